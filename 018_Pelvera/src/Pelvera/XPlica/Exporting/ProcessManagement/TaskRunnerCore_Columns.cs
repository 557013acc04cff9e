/*
 * Resolves column values for exported items and writes them onto file, folder or list items as
 * named columns, covering BDC values, url/text pairs and managed metadata terms looked up through
 * xlistWebService. GetColumnValue relies on ConstructLobColumnValue, which caches each resolved
 * value in Lookups. It then pushes the compiled key and any secondary values through
 * CascadeColumns and ReturnTextFieldValue. ProcessTaxonomyItem resolves term paths with GetTerm,
 * can create the missing tail of a path with AddTerms, and writes a WssID-and-term string through
 * SetColumn. IsValidTaskItem and SaveItemVersion use the task's item action and existing-item
 * option to decide whether an existing list item is reused, sharing state through fields such as
 * existingItem and userIsOfflining. Failures mostly come back as returned messages or error codes,
 * and exceptions are logged rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Web;
using Pelvera.XPlica.Exporting.ItemManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using TermDetails = Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		internal string GetColumnValue(ItemBase item, SPListItemColumnValuePairBase groupColumn, string columnValue, out string compiledKey)
		{
			string text = null;
			string spFieldName = null;
			LobSystemDetails details = null;
			text = ConstructLobColumnValue(groupColumn, columnValue, out compiledKey, out details);
			columnValue = string.Empty;
			if (details != null)
			{
				try
				{
					if (typeof(ListItem).Equals(item.GetType()))
					{
						columnValue = compiledKey;
					}
					else
					{
						columnValue = "@VALUE" + compiledKey;
					}
					spFieldName = groupColumn.SpFieldInternalName;
					// In crawl mode (XplicaCrawl equals 1) the internal name goes through
					// CrawlHelper.EncodeFieldName before the column is written; otherwise it is
					// used unchanged.
					if (requestOptions != null && requestOptions.XplicaCrawl == 1)
					{
						spFieldName = CrawlHelper.EncodeFieldName(groupColumn.SpFieldInternalName);
					}
					CascadeColumns(item, spFieldName, columnValue);
					columnValue = null;

					// Each secondary value is checked twice. A match with the column's own object
					// field writes a second column under the display name. A match in
					// UserDefinedValues can copy the value into another mapped column.
					foreach (SecondaryBdcDetails secondaryValue in details.SecondaryBdcValues)
					{
						if (string.Equals(secondaryValue.SecondaryBdcFieldName, groupColumn.ObjectFieldName, StringComparison.InvariantCultureIgnoreCase))
						{
							compiledKey = secondaryValue.SecondaryBdcFieldValue;
							if (typeof(ListItem).Equals(item.GetType()))
							{
								columnValue = compiledKey;
							}
							else
							{
								columnValue = "@VALUE" + compiledKey;
							}
							CascadeColumns(item, groupColumn.SpFieldDisplayName, columnValue);
						}
						// UserDefinedValues is keyed by the URL-encoded field name, so the
						// secondary name is encoded with HttpUtility.UrlEncode before lookup; for
						// example, a space becomes '+'.
						string bdcEncodedFieldName = HttpUtility.UrlEncode(secondaryValue.SecondaryBdcFieldName);
						if (groupColumn.UserDefinedValues.ContainsKey(bdcEncodedFieldName))
						{
							string targetColumn = string.Empty;
							string targetFieldMapping = string.Empty;
							targetFieldMapping = groupColumn.UserDefinedValues[bdcEncodedFieldName];
							if (requestOptions != null)
							{
								// The first other column whose display name matches the mapping
								// target, case-insensitively, receives the value through
								// ReturnTextFieldValue. The group column itself is excluded, and a
								// failure on one candidate is logged while the search continues.
								foreach (SPListItemColumnValuePairBase objColumn in requestOptions.SPListColumnValuePair)
								{
									try
									{
										if (!objColumn.Equals(groupColumn) && string.Equals(targetFieldMapping, objColumn.SpFieldDisplayName, StringComparison.InvariantCultureIgnoreCase))
										{
											ReturnTextFieldValue(item, objColumn, secondaryValue.SecondaryBdcFieldValue, out targetColumn);
											break;
										}
									}
									catch (Exception writeEx)
									{
#pragma warning disable 0168
										LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.getColumnValue, "Exception", writeEx.Message);
#pragma warning restore 0168
									}
								}
							}
						}
					}
				}
#pragma warning disable 0168
				catch (Exception exception)
				{
					// Any failure while writing columns is logged and swallowed; the lookup
					// message in text is still returned.
					LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.getColumnValue, exception.Message);
				}
#pragma warning restore 0168
			}
			return text;
		}

		/// <summary>
		/// Adds the column by exact runtime type, so a subclass of FileItem, FolderItem or ListItem
		/// matches none of the checks and the value is dropped without notice. A null item throws
		/// NullReferenceException from GetType.
		/// </summary>
		internal void CascadeColumns(ItemBase groupItem, string columnName, string columnValue)
		{
			if (typeof(FileItem).Equals(groupItem.GetType()))
			{
				FileItem fileItem = null;
				fileItem = groupItem as FileItem;
				fileItem.AddColumn(columnName, columnValue);
				fileItem = null;
				return;
			}
			if (typeof(FolderItem).Equals(groupItem.GetType()))
			{
				FolderItem objFolderItem = null;
				objFolderItem = groupItem as FolderItem;
				objFolderItem.AddColumn(columnName, columnValue);
				objFolderItem = null;
				return;
			}
			if (typeof(ListItem).Equals(groupItem.GetType()))
			{
				ListItem objListItem = null;
				objListItem = groupItem as ListItem;
				objListItem.AddColumn(columnName, columnValue);
				objListItem = null;
			}
		}

		/// <summary>
		/// Splits a value into url and text and returns whether it could. A value starting with
		/// "url:" and containing "|description:" splits at the last description marker. Anything
		/// else splits at the first colon, so "Home:Page" gives url "Home" and text "Page". A value
		/// with no colon returns false with both outputs empty. A null value throws before either
		/// try block.
		/// </summary>
		internal static bool SplitHyperLinkValue(string value, out string url, out string text)
		{
			bool isUrl = false;
			url = string.Empty;
			text = string.Empty;
			int descriptionIndex = 0;
			if (value.StartsWith("url:", StringComparison.InvariantCultureIgnoreCase) && value.LastIndexOf("|description:", StringComparison.InvariantCultureIgnoreCase) >= 0)
			{
				try
				{
					descriptionIndex = value.LastIndexOf("|description:", StringComparison.InvariantCultureIgnoreCase);
					text = value.Substring(descriptionIndex + 13);
					url = value.Substring(4, descriptionIndex - 4);
					isUrl = true;
				}
				catch (Exception writeEx)
				{
#pragma warning disable 0168
					LogHelper.log.WriteToLog(Resource.TaskRunnerCoreColumns, Resource.isHyperLinkValue, "Exception", writeEx.Message);
#pragma warning restore 0168
				}
			}
			else
			{
				try
				{
					int seperator = value.IndexOf(':');
					if (seperator > -1)
					{
						url = value.Substring(0, seperator);
						text = value.Substring(seperator + 1);
						isUrl = true;
					}
				}
				catch (Exception writeEx)
				{
#pragma warning disable 0168
					LogHelper.log.WriteToLog(Resource.TaskRunnerCoreColumns, Resource.isHyperLinkValue, "Exception", writeEx.Message);
#pragma warning restore 0168
				}
			}
			return isUrl;
		}

		/// <summary>
		/// Returns an empty string on success and a user-facing message otherwise; it never throws.
		/// Empty or whitespace-only values return empty with no details and no key. Results are
		/// cached in Lookups under the column name and raw column value, so a repeated value in the
		/// same column skips the web service call.
		/// </summary>
		internal string ConstructLobColumnValue(SPListItemColumnValuePairBase groupColumn, string columnValue, out string compiledKey, out LobSystemDetails details)
		{
			string throwMessage = string.Empty;
			string url = string.Empty;
			string text = string.Empty;
			TaskRunnerCore.CompiledLookup objLookup = null;
			compiledKey = string.Empty;
			details = null;
			try
			{
				if (!string.IsNullOrEmpty(columnValue) && columnValue.Trim() != string.Empty)
				{
					// Without a web service that reports CanUpdateSystemMetadata, no lookup is
					// tried and the caller gets the bdcExceptValue message naming the column
					// title.
					if (xlistWebService != null && xlistWebService.CanUpdateSystemMetadata)
					{
						// The cache key is the display name, a pipe and the raw untrimmed value,
						// e.g. "Customer|ACME". " ACME" with a leading space is therefore a
						// separate entry.
						string lookupKey = string.Concat(groupColumn.SpFieldDisplayName, "|", columnValue);
						if (Lookups != null && Lookups.ContainsKey(lookupKey))
						{
							objLookup = Lookups[lookupKey];
							compiledKey = objLookup.CompiledValue;
							details = objLookup.Details;
							LogHelper.log.WriteToLog(Resource.TaskRunnerCoreColumns, Resource.BDCValueFound, Resource.ValueFrom, columnValue);
						}
						else
						{
							// A colon marks a url/text pair, which is sent to the GetPropertyID
							// overload taking both parts; a value without a colon is looked up as
							// one string.
							if (columnValue.IndexOf(':') >= 0)
							{
								if (SplitHyperLinkValue(columnValue, out url, out text))
								{
									details = xlistWebService.GetPropertyID(requestOptions.MasterOptions.SharePointSiteUrl, requestOptions.ServerID.ToString(), groupColumn.SpFieldDisplayName, url, text, out throwMessage);
								}
								else
								{
									throwMessage = string.Concat(Resource.IncorrectLinkFormat, groupColumn.SpFieldTitle, Resource.CheckColumn);
								}
							}
							else
							{
								details = xlistWebService.GetPropertyID(requestOptions.MasterOptions.SharePointSiteUrl, requestOptions.ServerID.ToString(), groupColumn.SpFieldDisplayName, columnValue, out throwMessage);
							}
							// Only successful lookups are cached, so a value that failed is asked
							// of the web service again for the next item. The ContainsKey check
							// keeps Add from throwing on a duplicate key.
							if (details != null)
							{
								compiledKey = details.EncodedPropertyFieldKey;
								if (Lookups == null)
								{
									Lookups = new Dictionary<string, TaskRunnerCore.CompiledLookup>();
								}
								if (Lookups != null && !Lookups.ContainsKey(lookupKey))
								{
									Lookups.Add(lookupKey, new TaskRunnerCore.CompiledLookup(compiledKey, details));
								}
							}
							else
							{
								// The service's own message is wrapped between the list-name and
								// column-title resources.
								throwMessage = string.Concat(Resource.Listname, groupColumn.SpFieldTitle, Resource.Column, throwMessage, Resource.getException);
							}
						}
					}
					else
					{
						throwMessage = string.Concat(Resource.bdcExceptValue, groupColumn.SpFieldTitle, Resource.CheckColumn);
					}
				}
			}
			catch (Exception exception)
			{
				// On an exception the key is cleared and the exception message becomes the return
				// value; details is not reset here.
				compiledKey = string.Empty;
				throwMessage = exception.Message;
				LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.BDCValueFound, Resource.ConstLOB, exception.Message);
			}
			return throwMessage;
		}

		/// <summary>
		/// Returns the service's encoded ID for the property name. It returns an empty string when
		/// there is no service, when the service cannot update system metadata, or when the call
		/// throws.
		/// </summary>
		internal string GetEncodedPropertyID(string propertyName)
		{
			string encodedPropertyId = string.Empty;
			try
			{
				if (xlistWebService != null && xlistWebService.CanUpdateSystemMetadata)
				{
					encodedPropertyId = xlistWebService.GetEncodedPropertyID(propertyName);
				}
			}
			catch (Exception e)
			{
				LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.getBDCENC, Resource.getEncodeException, e.Message);
			}
			return encodedPropertyId;
		}

		/// <summary>
		/// Resolves resolveValue through the site's PickerResolver.asmx service and returns the
		/// identifier value for a unique or multiple match, otherwise an empty string. A new
		/// resolver is created with the request manager's credentials on every call and disposed in
		/// the finally block. Errors are logged, not thrown.
		/// </summary>
		internal string GetBDCItemPicker(SPListItemColumnValuePairBase groupColumn, string resolveValue, string bdcEntityName)
		{
			Pelvera.XPlica.Exporting.BdcResolveManagement.BDCFieldsResolver objBDCFieldsResolver = null;
			Pelvera.XPlica.Exporting.BdcResolveManagement.ResolveResult objResolve = null;
			string resultValue = string.Empty;
			try
			{
				objBDCFieldsResolver = new Pelvera.XPlica.Exporting.BdcResolveManagement.BDCFieldsResolver();
				// The path is appended with no separator, so the site URL is expected to end with
				// a slash.
				objBDCFieldsResolver.Url = string.Concat(requestOptions.MasterOptions.SharePointSiteUrl, "_vti_bin/_layouts/PickerResolver.asmx");
				objBDCFieldsResolver.Credentials = requestOptions.RequestManager.GetCredentials();
				objResolve = objBDCFieldsResolver.Resolve(groupColumn.BdcNamespace, groupColumn.BdcEntityName, bdcEntityName, resolveValue);

				// On MultipleMatch the result's Identifier is taken as returned, with no further
				// choice among the matches.
				if (objResolve.Status == Pelvera.XPlica.Exporting.BdcResolveManagement.ResolveStatus.UniqueMatch || objResolve.Status == Pelvera.XPlica.Exporting.BdcResolveManagement.ResolveStatus.MultipleMatch)
				{
					resultValue = objResolve.Identifier.Value;
				}
			}
			catch (Exception e)
			{
				LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.getBDCValue, e.Message);
			}
			finally
			{
				if (objBDCFieldsResolver != null)
				{
					objBDCFieldsResolver.Dispose();
					objBDCFieldsResolver = null;
				}
			}
			return resultValue;
		}

		/// <summary>
		/// The out taxnomyValue carries "Label|GUID" for a single term, or "Label|GUID;" per term
		/// for a multi-value column. LinkValue may rewrite columnValue before the switch. List
		/// types other than the two managed metadata cases leave the result and taxnomyValue empty.
		/// Inside each case the term store ID replaces the initial 100 before any lookup.
		/// </summary>
		internal string ProcessTaxonomyItem(ItemBase groupItem, SPListItemColumnValuePairBase groupColumn, string columnValue, out string taxnomyValue)
		{
			//Returns the message if any error ocurs
			int taxnomyID = 100;
			string resultValue = string.Empty;
			string d_valueFound = string.Empty;
			string valueHolder = string.Empty;
			taxnomyValue = string.Empty;
			string createTermAttempted = string.Empty;
			string WssIdColumnValue = string.Empty;
			groupColumn.LinkValue(columnValue, ref columnValue, ref WssIdColumnValue);
			switch (groupColumn.ListType)
			{
				case "ManagedMetadataNoMulti":
					{
						if (!string.IsNullOrEmpty(columnValue))
						{
							string termPath = string.Empty;
							int termWssId = -1;
							try
							{
								taxnomyID = groupColumn.TermStoreDetails.TermStoreID;
								termPath = columnValue.Trim();
								columnValue = string.Empty;
								// A semicolon after the first character means several terms in a
								// single-value column. That value is rejected with the
								// multipleTerm message and no lookup is made.
								if (termPath.IndexOf(';') > 0)
								{
									resultValue = string.Concat(Resource.multipleTerm, groupColumn.SpFieldTitle, Resource.multipleTerm1);
								}
								else
								{
									//Performing name validation
									TermDetails objTerms = GetTerm(groupColumn, termPath, taxnomyID);
									if (objTerms == null && groupColumn.XPlicaCreateTerm)
									{
										//Trying to create a term if does not exists
										string[] taxonomyTerms = termPath.Split(new string[]
										{
											"|"
										}, StringSplitOptions.RemoveEmptyEntries);
										string taxonomyTermLabel = string.Empty;
										string taxonomyLabelFoundUpto = string.Empty;
										string taxonomyTermGUID = groupColumn.XPlicaTaxonomyRootNodeName;
										bool XTChecked = true;
										bool KeyScan = false;
										try
										{
											string[] array = taxonomyTerms;
											for (int i = 0; i < array.Length; i++)
											{
												string value = array[i];
												// A segment containing a double quote, a semicolon
												// or an angle bracket blocks creation for the whole
												// path and yields the createTermAttempted message.
												if (value.IndexOfAny(new char[]
												{
													'"',
													';',
													'<',
													'>',
													'|'
												}) != -1)
												{
													KeyScan = true;
													XTChecked = false;
													break;
												}
											}
										}
										catch (Exception writeEx)
										{
											XTChecked = false;
#pragma warning disable 0168
											LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, "Exception", writeEx.Message);
#pragma warning restore 0168
										}
										if (KeyScan)
										{
											resultValue = string.Concat(Resource.createTermAttempted, termPath, Resource.createTermAttempted1);
										}
										else
										{
											// Walks the path prefix by prefix to find the deepest
											// existing term. For "A|B|C" where A and A|B exist,
											// B's GUID becomes the parent and
											// taxonomyLabelFoundUpto is "C". If even A is missing,
											// the remainder is the whole path and the parent stays
											// XPlicaTaxonomyRootNodeName. A one-segment prefix is
											// matched by label alone in GetTerm.
											for (int incrementer = 0; incrementer < taxonomyTerms.LongLength; incrementer++)
											{
												try
												{
													if (!XTChecked)
													{
														break;
													}
													taxonomyTermLabel = string.Join("|", taxonomyTerms, 0, incrementer + 1);
													TermDetails taxonomyTermObject = GetTerm(groupColumn, taxonomyTermLabel, taxnomyID);
													if (taxonomyTermObject == null)
													{
														taxonomyLabelFoundUpto = string.Join("|", taxonomyTerms, incrementer, taxonomyTerms.Length - incrementer);
														break;
													}
													else
													{
														taxonomyTermGUID = taxonomyTermObject.TermGUID;
													}
												}
												catch (Exception culitsCreator)
												{
													XTChecked = false;
													resultValue = Resource.createTermAttempted2;
#pragma warning disable 0168
													LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, "Exception encountered while ensuring the value", culitsCreator.Message);
#pragma warning restore 0168
												}
											}
										}

										//Creating a term if it does not exists
										try
										{
											// Creation runs only when a missing tail was found and
											// no check failed. The parent string must parse as a
											// GUID, or the Guid constructor throws and its message
											// becomes the result. If every prefix exists, nothing
											// is created and objTerms stays null.
											if (XTChecked && !string.IsNullOrEmpty(taxonomyLabelFoundUpto))
											{
												objTerms = xlistWebService.AddTerms(groupColumn.TermStoreDetails.TermStoreName, groupColumn.TermSetName, new Guid(taxonomyTermGUID), taxonomyLabelFoundUpto);
											}
										}
										catch (Exception culitsCreator)
										{
											resultValue = culitsCreator.Message;
#pragma warning disable 0168
											LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, culitsCreator.Message);
#pragma warning restore 0168
										}
									}
									if (objTerms != null)
									{
										// This branch never parses a WssID, so valueHolder always
										// starts with -1, e.g. "-1;#Paris|" followed by the term
										// GUID.
										taxnomyValue = objTerms.TermLabel + "|" + objTerms.TermGUID;
										valueHolder = termWssId + ";#" + taxnomyValue;
										if (string.IsNullOrEmpty(taxnomyValue))
										{
											columnValue = termPath;
										}
										else
										{
											columnValue = taxnomyValue;
										}
									}
									else if (string.IsNullOrEmpty(resultValue))
									{
										d_valueFound = termPath;
										resultValue = string.Concat(Resource.taxonomyValueNotFound, d_valueFound, Resource.termStoreName1, groupColumn.SpFieldTitle, Resource.utilizeTermStoredef);
									}

									//Writing WSSID and Term to compatibility column.
									if (string.IsNullOrEmpty(resultValue) && !string.IsNullOrEmpty(valueHolder))
									{
										try
										{
											string cmphiddenColumn = string.Concat("@VALUE", valueHolder);
											SetColumn(groupItem, groupColumn.SpFieldDisplayName, cmphiddenColumn);
										}
										catch (Exception compatibilityException)
										{
#pragma warning disable 0168
											LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, "Exception encountered while writing to compatibility column", groupColumn.SpFieldTitle, compatibilityException.Message);
#pragma warning restore 0168
										}
									}

								}
							}
							catch (Exception exception)
							{
								// Failures reaching this handler are logged without setting a
								// message, so the result can be empty even though no term was
								// written.
								columnValue = termPath;
#pragma warning disable 0168
								LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, exception.Message);
#pragma warning restore 0168
							}
						}
						break;
					}
				case "ManagedMetadataMulti":
					{
						if (!string.IsNullOrEmpty(columnValue))
						{
							string termSetString = string.Empty;
							int termWssId = -1;

							try
							{
								taxnomyID = groupColumn.TermStoreDetails.TermStoreID;
								termSetString = columnValue.Trim();
								columnValue = string.Empty;
								// For the FormLinks term set, the raw string is written with the
								// "@VALUE" prefix to a WssCommandString column, and no terms are
								// looked up.
								if (groupColumn.TermSetName.Equals("FormLinks", StringComparison.InvariantCultureIgnoreCase))
								{
									CascadeColumns(groupItem, "WssCommandString", string.Concat("@VALUE", termSetString));
								}
								else
								{
									// Terms are separated by ';' with empty entries dropped. Each
									// term goes through the same lookup, character check and
									// creation steps as the single-value case.
									string[] termsSet = termSetString.Split(new char[]
									{
										';'
									}, StringSplitOptions.RemoveEmptyEntries);
									if (termsSet != null)
									{
										foreach (string termString in termsSet)
										{
											//Performing name validation
											{
												TermDetails objTerms = GetTerm(groupColumn, termString, taxnomyID);
												if (objTerms == null && groupColumn.XPlicaCreateTerm)
												{
													//Trying to create a term if does not exists
													string[] taxonomyTerms = termString.Split(new string[]
													{
														"|"
													}, StringSplitOptions.RemoveEmptyEntries);
													string taxonomyTermLabel = string.Empty;
													string taxonomyLabelFoundUpto = string.Empty;
													string taxonomyTermGUID = groupColumn.XPlicaTaxonomyRootNodeName;
													bool XTChecked = true;
													bool ItemScan = false;
													try
													{
														string[] array = taxonomyTerms;
														for (int i = 0; i < array.Length; i++)
														{
															string value = array[i];
															if (value.IndexOfAny(new char[]
															{
																'"',
																';',
																'<',
																'>',
																'|'
															}) != -1)
															{
																ItemScan = true;
																XTChecked = false;
																break;
															}
														}
													}
													catch (Exception writeEx)
													{
														XTChecked = false;
#pragma warning disable 0168
														LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, "Exception", writeEx.Message);
#pragma warning restore 0168
													}
													if (ItemScan)
													{
														// Terms with forbidden characters are collected here
														// rather than stopping the loop, so the remaining
														// terms are still processed.
														createTermAttempted = string.Concat(createTermAttempted, termString, ";");
													}
													else
													{
														for (int incrementing = 0; incrementing < taxonomyTerms.LongLength; incrementing++)
														{
															try
															{
																if (!XTChecked)
																{
																	break;
																}
																taxonomyTermLabel = string.Join("|", taxonomyTerms, 0, incrementing + 1);
																TermDetails taxonomyTermObject = GetTerm(groupColumn, taxonomyTermLabel, taxnomyID);
																if (taxonomyTermObject == null)
																{
																	taxonomyLabelFoundUpto = string.Join("|", taxonomyTerms, incrementing, taxonomyTerms.Length - incrementing);
																	break;
																}
																else
																{
																	taxonomyTermGUID = taxonomyTermObject.TermGUID;
																}
															}
															catch (Exception externalException)
															{
																XTChecked = false;
																resultValue = Resource.createTermAttempted2;
#pragma warning disable 0168
																LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, "Exception encountered while ensuring the value", externalException.Message);
#pragma warning restore 0168
															}
														}
													}
													try
													{
														if (XTChecked && !string.IsNullOrEmpty(taxonomyLabelFoundUpto))
														{
															objTerms = xlistWebService.AddTerms(groupColumn.TermStoreDetails.TermStoreName, groupColumn.TermSetName, new Guid(taxonomyTermGUID), taxonomyLabelFoundUpto);
														}
													}
													catch (Exception culitsCreator)
													{
														resultValue = culitsCreator.Message;
#pragma warning disable 0168
														LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, culitsCreator.Message);
#pragma warning restore 0168
													}
												}
												if (objTerms != null)
												{
													// Unlike the single-value case, the WssID is parsed
													// from the term, falling back to -1. Two terms give
													// a valueHolder such as "12;#A|g1;#-1;#B|g2;#".
													if (!int.TryParse(objTerms.TermWssID, out termWssId))
													{
														termWssId = -1;
													}
													taxnomyValue = taxnomyValue + objTerms.TermLabel + "|" + objTerms.TermGUID + ";";
													valueHolder = valueHolder + termWssId + ";#" + objTerms.TermLabel + "|" + objTerms.TermGUID + ";#";
													if (string.IsNullOrEmpty(taxnomyValue))
													{
														columnValue = termSetString;
													}
													else
													{
														columnValue = taxnomyValue;
													}
												}
												else if (string.IsNullOrEmpty(resultValue))
												{
													// Missing terms are listed only while no exception
													// message is set; after one is set, later misses are
													// not added.
													d_valueFound = string.Concat(d_valueFound, termString, ";");
												}
											}
										}
									}
									// This write happens before the summary messages below are
									// built, so found terms are still written when other terms
									// were missing or had forbidden characters. An exception
									// message from the steps above prevents it.
									if (string.IsNullOrEmpty(resultValue) && !string.IsNullOrEmpty(valueHolder))
									{
										try
										{
											string cmphiddenColumn = string.Concat("@VALUE", valueHolder);
											SetColumn(groupItem, groupColumn.SpFieldDisplayName, cmphiddenColumn);
										}
										catch (Exception compatibilityException)
										{
#pragma warning disable 0168
											LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, "Exception encountered while writing to compatibility column", groupColumn.SpFieldTitle, compatibilityException.Message);
#pragma warning restore 0168
										}
									}
									// Forbidden-character terms take precedence over missing terms
									// in the final message, and either one replaces an exception
									// message set earlier.
									if (!string.IsNullOrEmpty(createTermAttempted))
									{
										resultValue = string.Concat(Resource.createAddMulti, groupColumn.SpFieldTitle, Resource.createAddMultiTerms, createTermAttempted);
									}
									else if (!string.IsNullOrEmpty(d_valueFound))
									{
										resultValue = string.Concat(Resource.createAddMulti, groupColumn.SpFieldTitle, Resource.createAddMultiTaxonomyVal, d_valueFound);
									}
								}
							}
							catch (Exception exception)
							{
								// Failures outside the per-step handlers are logged, and
								// resultValue keeps whatever it already held.
								columnValue = termSetString;
								LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.ensureValues, exception.Message);
							}
						}
						break;
					}
			}

			return resultValue;
		}

		/// <summary>
		/// Looks up a term by label in the column's term set and, for a '|' path, picks the
		/// candidate whose parent path matches. For "Europe|France|Paris" the label is "Paris" and
		/// the parent is "Europe|France". A candidate with TermPath "Europe;France;Paris" becomes
		/// "Europe|France|Paris", its parent matches case-insensitively, and it is returned. A
		/// plain label returns the first candidate, and any failure returns null.
		/// </summary>
		private Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails GetTerm(SPListItemColumnValuePairBase groupColumn, string groupColumnPath, int taxnomyID)
		{
			string columnPath = string.Empty;
			bool usingFullPath = false;
			Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails objTerms = null;
			string termLabel = string.Empty;
			string parentTermLabel = string.Empty;
			string termsParentPath = string.Empty;
			try
			{
				columnPath = groupColumnPath.Trim();
				termLabel = columnPath;

				if (columnPath.IndexOf("|") >= 0)
				{
					usingFullPath = true;
					termLabel = columnPath.Substring(columnPath.LastIndexOf("|") + 1);
					termsParentPath = columnPath.Substring(0, columnPath.LastIndexOf("|")).Trim();
				}

				Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails[] termsCollection = xlistWebService.GetTermsByLabel(groupColumn.TermStore.TermStoreName, groupColumn.TermSetName, termLabel, taxnomyID);
				if (termsCollection != null && termsCollection.Length > 0)
				{
					if (usingFullPath)
					{
						foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termObject in termsCollection)
						{
							string temporaryTermPath = string.Empty;
							parentTermLabel = string.Empty;
							try
							{
								if (termObject != null)
								{
									//Remove the Breadcrum Delimiter with it is with.
									temporaryTermPath = termObject.TermPath.Replace(";", "|").Trim();
									// A candidate whose path has no delimiter makes Substring
									// throw; the per-candidate catch logs it and the search moves
									// on to the next candidate.
									parentTermLabel = temporaryTermPath.Substring(0, temporaryTermPath.LastIndexOf("|")).Trim();
								}
								if (parentTermLabel.Equals(termsParentPath, StringComparison.InvariantCultureIgnoreCase))
								{
									objTerms = termObject;
									break;
								}
							}
							catch (Exception writeEx)
							{
#pragma warning disable 0168
								LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.getGroupColumnError, "Column difference found :", groupColumnPath, writeEx.Message);
#pragma warning restore 0168
							}
						}
					}
					else
					{
						objTerms = termsCollection[0];
					}
				}
			}
			catch (Exception writeEx)
			{
				objTerms = null;
#pragma warning disable 0168
				LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.getGroupColumnError, groupColumnPath, writeEx.Message);
#pragma warning restore 0168
			}
			return objTerms;
		}

		/// <summary>
		/// Uses the same exact-type dispatch as CascadeColumns. Because exact types cannot overlap,
		/// checking ListItem before FolderItem does not change the result.
		/// </summary>
		internal void SetColumn(ItemBase item, string columnName, string columnValue)
		{
			if (typeof(FileItem).Equals(item.GetType()))
			{
				FileItem objFileItem = null;
				objFileItem = item as FileItem;
				objFileItem.AddColumn(columnName, columnValue);
				objFileItem = null;
				return;
			}
			if (typeof(ListItem).Equals(item.GetType()))
			{
				ListItem objListItem = null;
				objListItem = item as ListItem;
				objListItem.AddColumn(columnName, columnValue);
				objListItem = null;
				return;
			}
			if (typeof(FolderItem).Equals(item.GetType()))
			{
				FolderItem objFolderItem = null;
				objFolderItem = item as FolderItem;
				objFolderItem.AddColumn(columnName, columnValue);
				objFolderItem = null;
			}
		}

		/// <summary>
		/// Decides whether the current item may be written and records what was found in
		/// existingItem and userIsOfflining. It returns false only when a reference column or
		/// folder item cannot be resolved, when an update has no reference columns and
		/// isDMSOnServer is set, or when something throws. Every other path returns true.
		/// </summary>
		private bool IsValidTaskItem(FolderItem groupItem, FileItem fileItem)
		{
			userIsOfflining = false;
			Pelvera.Office.SharePoint.Remoting.RequestManagement.RemoteObjectType itemType = default(Pelvera.Office.SharePoint.Remoting.RequestManagement.RemoteObjectType);
			object documentInfo = null;
			bool isValid = true;

			try
			{
				// In crawl mode (XplicaCrawl equals 1) the whole check is skipped and the item
				// counts as valid.
				if (requestOptions.XplicaCrawl != 1)
				{
					itemFetchError = false;

					// RunPause reads the file item's TaskItem first, so a null fileItem throws
					// here and the method returns false through the catch.
					RunPause(fileItem.TaskItem);

					if (currentTask.ItemOptions.ItemAction == Pelvera.XPlica.Exporting.Model.ItemActionOptions.Add)
					{
						return true;
					}

					if (currentTask.ItemOptions.ItemAction == Pelvera.XPlica.Exporting.Model.ItemActionOptions.Update)
					{
						// updateItemReferenceColumns is a comma-separated list, and each name
						// fills one entry of the query collection keyed by the column's display
						// name; "Title, Code" gives two entries.
						if (!string.IsNullOrEmpty(updateItemReferenceColumns))
						{
							newItemCollectionColumnValues = new System.Collections.Specialized.NameValueCollection();
							string[] columnValues = updateItemReferenceColumns.Split(',');
							foreach (string columnData in columnValues)
							{
								// RefreshColumnInfo gets the trimmed name, while RefreshFolderItem
								// gets the name as split. The checks below read SPListColumn,
								// folderItem and folderItemColumnValue after these two calls.
								RefreshColumnInfo(columnData.Trim());
								RefreshFolderItem(fileItem, columnData);

								if (SPListColumn == null)
								{
									ErrorCode = -700;
									ErrorDetails = string.Empty;
									ErrorDescription = string.Concat(Resource.columnValuesNotFound, columnData, Resource.catchedInferno);
									SendXPlicaExceptionMail();
									LogGenericItemDetails();
									WriteRPCDetailsLog();
									isValid = false;
									break;
								}

								if (folderItem == null)
								{
									ErrorCode = -700;
									ErrorDetails = string.Empty;
									ErrorDescription = string.Concat(Resource.columnValuesNotFound, columnData, Resource.cacthedDefies);
									SendXPlicaExceptionMail();
									LogGenericItemDetails();
									WriteRPCDetailsLog();
									isValid = false;
									break;
								}

								newItemCollectionColumnValues.Set(SPListColumn.SpFieldDisplayName, folderItemColumnValue);

								// Both fields are cleared after each column, so a value left from
								// one column cannot pass the null checks for the next.
								SPListColumn = null;
								folderItem = null;
							}
							if (!isValid)
							{
								return isValid;
							}

							// The collected values are used to query for an existing document, and
							// only a ListItem result is stored in existingItem.
							documentInfo = groupItem.GetSharePointDocumentDetails(newItemCollectionColumnValues, ref itemType, Pelvera.Office.SharePoint.Remoting.SPViewScope.Default);
							if (itemType == Pelvera.Office.SharePoint.Remoting.RequestManagement.RemoteObjectType.ListItem)
							{
								existingItem = documentInfo as ListItem;
							}

							if (existingItem != null && existingItem.IsDocumentAvailable())
							{
								// Overwrite sets userIsOfflining before returning true, and
								// CreateNewVersion returns true. Any other option falls through to
								// the final return, which is also true here.
								switch (currentTask.ItemOptions.Option)
								{
									case Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.Overwrite:
										{
											userIsOfflining = true;
											return true;
										}
									case Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.CreateNewVersion:
										{
											return true;
										}
								}
							}
						}
						else if (isDMSOnServer)
						{
							// With no reference columns and isDMSOnServer set, the item is
							// rejected with error -700 and cacheItemId in ErrorDetails.
							isValid = false;
							ErrorCode = -700;
							ErrorDescription = Resource.isValidTaskDetails;
							ErrorDetails = cacheItemId;
							SendXPlicaExceptionMail();
							LogGenericItemDetails();
							WriteRPCDetailsLog();
						}
					}
				}
			}
			catch (Exception exception)
			{
				isValid = false;
				LogHelper.log.WriteToLog(Resource.taskRunnerCore, Resource.isValidTaskItem, exception.Message);
			}

			return isValid;
		}

		/// <summary>
		/// Takes a FileItem or a VersionItem (whose FileItem is used), validates it with
		/// IsValidTaskItem and, if valid, lets ProcessVersionItem fill existingItem. The commit and
		/// WriteItemInfo depend only on existingItem being set, not on the validation result. Any
		/// other item type leaves the file item null, which outside crawl mode makes validation
		/// fail. Exceptions set ErrorCode -801 and are logged.
		/// </summary>
		private void SaveItemVersion(FolderItem groupItem, object objItem, string fileName, double fileSize, System.IO.Stream fileStreamCopy)
		{
			FileItem objDirectFileItem = null;
			VersionItem objVersionItem = null;
			try
			{
				if (typeof(Pelvera.XPlica.Exporting.ItemManagement.FileItem).Equals(objItem.GetType()))
				{
					objDirectFileItem = objItem as Pelvera.XPlica.Exporting.ItemManagement.FileItem;
				}
				else if (typeof(Pelvera.XPlica.Exporting.ItemManagement.VersionItem).Equals(objItem.GetType()))
				{
					objVersionItem = objItem as Pelvera.XPlica.Exporting.ItemManagement.VersionItem;
					objDirectFileItem = objVersionItem.FileItem;
				}
				if (IsValidTaskItem(groupItem, objDirectFileItem))
				{
					ProcessVersionItem(groupItem, ref existingItem, fileName);
				}
				if (existingItem != null)
				{
					existingItem.CommitUpdate();
					WriteItemInfo(fileStreamCopy, existingItem, fileName);
				}
			}
			catch (Exception writeEx)
			{
				ErrorCode = -801;
#pragma warning disable 0168
				LogHelper.log.WriteToLog(Resource.taskRunnerCoreColumns, Resource.saveVersion, writeEx.Message);
#pragma warning restore 0168
			}
		}
	}
}
