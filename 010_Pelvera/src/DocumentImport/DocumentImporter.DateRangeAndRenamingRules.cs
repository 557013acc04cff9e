/*
 * Computes date windows for a range choice, builds a server folder path segment by segment, tests
 * renaming rules as case-insensitive regular expressions, expands brace token expressions from a
 * data row or a document's OLE summary properties, and joins field values into one string while
 * logging each field to a properties table. ExpandTokenValue reads the document at documentPath,
 * so DocumentPath must be set before an expression in exclude mode is expanded. ProcessTable
 * writes into propertiesTable and the shared lastError, resultBuilder and reservedFields fields,
 * so PropertiesTable must hold a table before it is called. Each method logs its failures and
 * turns them into default results instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using DSOFile;
using BdcFields;
using RemoteItems;
using Res = Resources.ResourceStrings;

namespace DocumentImport
{
	public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, IJobCancellation
	{
		/// <summary>
		/// Gives the inclusive day window for a range choice as midnight dates taken from
		/// DateTime.Today. Both outputs start at DateTime.MinValue, and any value a branch does not
		/// set stays so: ChangedOnToday and ChangedOnYesterday set only endDate, and a range not
		/// listed returns MinValue for both.
		/// </summary>
		private void GetDateRange(DateRangeEnum range, out DateTime startDate, out DateTime endDate)
		{
			DayOfWeek dayOfWeek;
			DateTime today;
			DateTime start = DateTime.MinValue;
			DateTime end = DateTime.MinValue;
			// The week runs from Sunday, so start steps back by the day's index: on Wednesday the
			// 17th, start is Sunday the 14th and end is the 17th; on a Sunday both are today.
			if (range == DateRangeEnum.ThisWeek)
			{
				DateTime current = DateTime.Today;
				end = current.Date;
				dayOfWeek = end.DayOfWeek;
				try
				{
					switch (dayOfWeek)
					{
					case DayOfWeek.Sunday:
						start = end;
						break;
					case DayOfWeek.Monday:
						start = end.AddDays(-1);
						break;
					case DayOfWeek.Tuesday:
						start = end.AddDays(-2);
						break;
					case DayOfWeek.Wednesday:
						start = end.AddDays(-3);
						break;
					case DayOfWeek.Thursday:
						start = end.AddDays(-4);
						break;
					case DayOfWeek.Friday:
						start = end.AddDays(-5);
						break;
					case DayOfWeek.Saturday:
						start = end.AddDays(-6);
						break;
					// Not reached for the seven DayOfWeek values; if it were, start would stay
					// MinValue.
					default:
						Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ThisWeek(), Res.DayOfWeekOutOfRange());
						break;
					}
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ThisWeek(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.WithinThisMonth)
			{
				try
				{
					end = DateTime.Today.Date;
					// Steps back Day-1 days to the first of the month: on the 17th, AddDays(-16)
					// gives the 1st.
					start = end.AddDays(-(end.Day - 1));
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.WithinThisMonth(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.WithinLastWeek)
			{
				DateTime currentDay = DateTime.Today;
				today = currentDay.Date;
				dayOfWeek = today.DayOfWeek;
				try
				{
					// end is the Saturday that closes the previous Sunday-based week: a Sunday
					// steps back one day, and a Saturday steps back seven to the Saturday before
					// it.
					switch (dayOfWeek)
					{
					case DayOfWeek.Sunday:
						end = today.AddDays(-1);
						break;
					case DayOfWeek.Monday:
						end = today.AddDays(-2);
						break;
					case DayOfWeek.Tuesday:
						end = today.AddDays(-3);
						break;
					case DayOfWeek.Wednesday:
						end = today.AddDays(-4);
						break;
					case DayOfWeek.Thursday:
						end = today.AddDays(-5);
						break;
					case DayOfWeek.Friday:
						end = today.AddDays(-6);
						break;
					case DayOfWeek.Saturday:
						end = today.AddDays(-7);
						break;
					}
					// The window is the seven days ending on that Saturday: on Wednesday the 17th,
					// end is Saturday the 13th and start is Sunday the 7th.
					start = end.AddDays(-6);
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.WithinLastWeek(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.WithinLastMonth)
			{
				try
				{
					today = DateTime.Today.Date;
					// Stepping back Day days lands on the last day of the previous month, and the
					// next line steps back to its first day: on March 17 in a non-leap year, end
					// is February 28 and start is February 1.
					end = today.AddDays(-today.Day);
					start = end.AddDays(-(end.Day - 1));
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.WithinLastMonth(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.ChangedOnToday)
			{
				try
				{
					end = DateTime.Today.Date;
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ChangedOnToday(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.ChangedOnYesterday)
			{
				try
				{
					end = DateTime.Today.Date.AddDays(-1);
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ChangedOnYesterday(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.LastOneWeek)
			{
				try
				{
					end = DateTime.Today.Date;
					// Seven days including today; the two-week branch below uses 13 to cover
					// fourteen days.
					start = end.AddDays(-6);
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.LastOneWeek(), ex.Message);
				}
			}
			else if (range == DateRangeEnum.LastTwoWeek)
			{
				try
				{
					end = DateTime.Today.Date;
					start = end.AddDays(-13);
				}
				catch (Exception ex)
				{
					Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.LastTwoWeek(), ex.Message);
				}
			}
			startDate = start;
			endDate = end;
		}
		/// <summary>
		/// Walks the segments of item.ServerUrl, renames each one through BuildAlternateName, and
		/// makes sure a folder exists for the path built so far, creating it or checking it out as
		/// the options require. Segments that rename to empty are skipped. The loop stops at the
		/// first segment that fails, so a false result means the path is only partly built.
		/// relativePath is the renamed path reached, without its leading separator.
		/// </summary>
		private bool ProcessPath(SharePointItem item, bool applyToLast, out string relativePath)
		{
			bool success = false;
			string segmentName = "";
			string currentPath = "";
			string lastSegment = string.Empty;
			bool checkOut = false;
			bool created = false;
			string parentUrl = string.Empty;
			try
			{
				string serverUrl = item.ServerUrl;
				string[] segments;
				int index;
				string errorText;
				bool isLastSegment;
				RemoteFile remoteFile;
				string parentFolderUrl;
				RemoteFile createdFile;
				char[] separators = new char[1] { '/' };
				segments = serverUrl.Split(separators);
				success = true;
				// parentUrl starts at the configured root. It moves to a folder's ServerUrl once
				// that folder is found or has passed the check-or-update path below, so the next
				// folder is created under it.
				parentUrl = AppConfig.RootItem.ServerUrl;
				if (segments.Length > 0)
				{
					// Kept in its raw, unrenamed form; it is compared against renamed segment
					// names below.
					lastSegment = segments[segments.Length - 1];
				}
				for (index = 0; success && index < segments.Length; index++)
				{
					segmentName = BuildAlternateName(segments[index], false);
					if (!string.IsNullOrEmpty(segmentName))
					{
						currentPath = currentPath + Res.PathSeparator() + segmentName;
						// From here on, item refers to the entry resolved for the renamed path so
						// far, not to the item passed in.
						item = AppConfig.UserResolver.Find(currentPath);
						ResolveContentType(item, documentPath);
						if (!item.Exists)
						{
							errorText = string.Empty;
							// True only when applyToLast is set and this renamed segment equals
							// the raw last segment, ignoring case. Any segment with that name
							// satisfies this, not just the final one.
							isLastSegment = segmentName.Equals(lastSegment, StringComparison.InvariantCultureIgnoreCase) ? applyToLast : false;
							// Direct creation needs a target site whose URL starts with the site
							// prefix, folder options with CreateFoldersDirectly set, and a last
							// segment. Every other case goes through the existence check and item
							// update in the else branch.
							if (targetSite != null && targetSite.Url.StartsWith(Res.SiteUrlPrefix(), StringComparison.InvariantCultureIgnoreCase) && folderOptions != null && folderOptions.CreateFoldersDirectly && isLastSegment != false)
							{
								statusText = Res.NewFolderCreation();
								statusDetail = Res.FolderCreationDetail();
								RecordElapsedTime();
								checkOut = true;
								// The folder is created under parentUrl. A false result stops the
								// loop and records error code -1.
								success = folderOptions.CreateFolder(parentUrl, targetSite.Url, segmentName, true);
								if (success)
								{
									created = true;
									relativePath = item.ServerUrl;
									ProcessFileEntry(item, checkOut, 1);
								}
								else
								{
									errorCode = -1;
									errorMessage = Res.FolderCreationFailed();
								}
							}
							else
							{
								if (targetSite != null && targetSite.Url.StartsWith(Res.SiteUrlPrefix(), StringComparison.InvariantCultureIgnoreCase) && folderOptions != null && folderOptions.CheckOutFolders && isLastSegment != false)
								{
									checkOut = true;
								}
								else
								{
									checkOut = false;
								}
								try
								{
									// A folder that already exists on the server counts as
									// created. Only when it does not is the item added through
									// UpdateItem under its located parent folder; either failure
									// leaves its message in errorText for errorLog.
									success = item.ExistsOnServer();
									created = success;
								}
								catch (Exception ex)
								{
									success = false;
									created = false;
									errorText = ex.Message;
									Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.CheckFolderExists(), ex.Message);
								}
								if (!success)
								{
									try
									{
										remoteFile = ItemLocator.Find(item.DisplayUrl);
										parentFolderUrl = string.Empty;
										if (remoteFile != null)
										{
											// If no remote file is located, the parent folder URL
											// passed to UpdateItem stays empty.
											parentFolderUrl = remoteFile.GetParentFolder().RelativeUrl;
										}
										success = item.UpdateItem(AppConfig, parentFolderUrl);
										created = success;
									}
									catch (Exception ex)
									{
										success = false;
										created = false;
										errorText = ex.Message;
										Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.AddFolderItem(), ex.Message);
									}
								}
								if (success)
								{
									statusText = Res.FolderCreated();
									statusDetail = Res.FolderCreatedDetail();
									RecordElapsedTime();
									// Check-out happens before ProcessFileEntry and check-in after
									// it. Check-in goes through a fresh ItemLocator lookup of the
									// same display URL.
									if (checkOut)
									{
										item.CheckOut();
									}
									ProcessFileEntry(item, checkOut, 1);
									if (checkOut)
									{
										if (created)
										{
											createdFile = ItemLocator.Find(item.DisplayUrl);
											createdFile.CheckIn();
										}
									}
								}
								else
								{
									// Failure messages accumulate in errorLog, each followed by
									// the separator.
									errorLog += errorText + Res.ErrorLogSeparator();
								}
								if (item != null)
								{
									parentUrl = item.ServerUrl;
								}
							}
						}
						else
						{
							// An existing folder becomes the parent of the next segment. On a site
							// whose URL has the prefix, checkOut is set even when CheckOutFolders
							// is off, but the item is checked out and its properties reloaded only
							// when that option is on.
							parentUrl = item.ServerUrl;
							if (targetSite != null && targetSite.Url.StartsWith(Res.SiteUrlPrefix(), StringComparison.InvariantCultureIgnoreCase))
							{
								checkOut = true;
								if (folderOptions != null && folderOptions.CheckOutFolders)
								{
									item.CheckOut();
									item.LoadProperties();
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// An exception outside the inner handlers, such as a null ServerUrl or a failed
				// lookup, ends the walk with false.
				success = false;
				Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.CreateFolderPath(), ex.Message);
			}
			// Drops the leading separator added before the first segment. An empty currentPath,
			// which happens when every segment renamed to empty, is returned as it is.
			relativePath = currentPath.Length > 0 ? currentPath.Substring(1) : currentPath;
			return success;
		}
		/// <summary>
		/// Tests a renaming rule against fileName. It reports Satisfied when the built expression
		/// matches, NotSatisfied when it does not, and ErrorOccurred when building or matching
		/// throws or the rename would give an empty name; in every case except Satisfied, newName
		/// is fileName unchanged. The pattern is written with wildcard and brace tokens from the
		/// resources and is turned into a regular expression before matching.
		/// </summary>
		private RenamingRuleValidationResult ValidateRenamingRule(string fileName, string pattern, string replacement, out string newName, out string errorText)
		{
			int braceCount;
			int length;
			string regexPattern = "";
			string remaining = "";
			braceCount = 0;
			RenamingRuleValidationResult result;
			Regex emptyRegex = new Regex("", RegexOptions.IgnoreCase);
			Regex regex = emptyRegex;
			errorText = "";
			try
			{
				result = RenamingRuleValidationResult.NotSatisfied;
				// The two reserved pattern names are used as regular expressions as they stand,
				// with no token translation.
				if (pattern.Equals(Res.FileNameOnly()))
				{
					regexPattern = pattern;
				}
				else if (pattern.Equals(Res.AllExtensionName()))
				{
					regexPattern = pattern;
				}
				else
				{
					if (pattern.Contains(Res.AllTextInBraces()))
					{
						remaining = pattern;
						// The loop condition re-reads the remaining text and the step cuts it
						// at its first '?'; it ends only when that prefix no longer holds the
						// token, and it throws if no '?' is present.
						for (; remaining.Contains(Res.AllTextInBraces()); remaining = remaining.Substring(0, remaining.IndexOf('?')))
						{
							braceCount++;
						}
						// Every brace token is replaced by the group prefix, the count from the
						// loop and the group suffix, so all occurrences get the same number.
						pattern = pattern.Replace(Res.AllTextInBraces(), Res.AllTextGroupPrefix() + braceCount + Res.AllTextGroupSuffix());
						regexPattern = pattern;
					}
					// Token at both ends: the first character is dropped and the rest, trailing
					// token included, becomes the expression. A pattern ending in the brace token
					// skips this case.
					if (pattern.StartsWith(Res.WildcardToken()) && pattern.EndsWith(Res.WildcardToken()) && !pattern.EndsWith(Res.AllTextInBraces()))
					{
						regexPattern = pattern.Substring(1, pattern.Length - 1);
					}
					else if (pattern.StartsWith(Res.WildcardToken()) && !pattern.EndsWith(Res.WildcardToken()))
					{
						// Leading token only: the suffix pattern is appended, then the first
						// character is dropped.
						length = pattern.Length;
						pattern = pattern.Insert(length, Res.WildcardSuffixPattern());
						regexPattern = pattern.Substring(1, pattern.Length - 1);
					}
					else if (!pattern.StartsWith(Res.WildcardToken()) && pattern.EndsWith(Res.WildcardToken()))
					{
						// Trailing token only: the prefix pattern is put in front, then the last
						// character is dropped.
						length = pattern.Length;
						pattern = pattern.Insert(0, Res.WildcardPrefixPattern());
						regexPattern = pattern.Substring(0, pattern.Length - 1);
					}
					else if (pattern.Contains(Res.WildcardToken()))
					{
						// Token inside the pattern: the suffix pattern is appended, and one
						// character is removed where the token first occurs.
						length = pattern.Length;
						pattern = pattern.Insert(length, Res.WildcardSuffixPattern());
						regexPattern = pattern.Remove(pattern.IndexOf(Res.WildcardToken()), 1);
					}
					else
					{
						regexPattern = pattern;
					}
				}
				// Matching ignores case, and Regex.Replace rewrites every match in fileName, so
				// the replacement may use group references such as $1.
				regex = new Regex(regexPattern, RegexOptions.IgnoreCase);
				if (regex.IsMatch(fileName))
				{
					newName = Regex.Replace(fileName, regexPattern, replacement, RegexOptions.IgnoreCase);
					result = RenamingRuleValidationResult.Satisfied;
				}
				else
				{
					newName = fileName;
					result = RenamingRuleValidationResult.NotSatisfied;
				}
				// A rename that empties the name is refused: the original name is kept and the
				// result becomes ErrorOccurred.
				if (string.IsNullOrEmpty(newName))
				{
					newName = fileName;
					result = RenamingRuleValidationResult.ErrorOccurred;
					errorText = Res.RenamingResultEmpty();
				}
			}
			catch (Exception ex)
			{
				// Reached for a malformed expression or a null argument. The pattern text, after
				// any token translation, is logged together with the file name and the
				// replacement.
				newName = fileName;
				result = RenamingRuleValidationResult.ErrorOccurred;
				errorText = Res.OperationFailed() + ex.Message;
				Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ValidateOperation(), Res.FileNameLabel() + fileName + Res.PatternLabel() + pattern + Res.ReplacePatternLabel() + replacement + Res.MessageSeparator() + ex.Message);
			}
			return result;
		}
		/// <summary>
		/// Path of the local document. ExpandTokenValue reads its OLE properties and file times in
		/// exclude mode, and ProcessPath passes it to ResolveContentType.
		/// </summary>
		public string DocumentPath
		{
			get
			{
				return documentPath;
			}
			set
			{
				documentPath = value;
			}
		}
		/// <summary>
		/// Expands one field expression into text; an expression without both braces comes back
		/// unchanged. Otherwise the field name lies between the first colon and the last
		/// expression-end marker, the mode picks where the value comes from, and the length and
		/// optional index parts cut a piece out of it. Any failure, such as a missing column, a
		/// document that cannot be opened or a cut outside the value, is logged and yields an empty
		/// string.
		/// </summary>
		public string ExpandTokenValue(string expression, DataRow row)
		{
			int length;
			string fileNamePattern = Res.FileNamePattern();
			string includePattern = Res.IncludePattern();
			string includeExcludePattern = Res.IncludeExcludePattern();
			string excludePattern = Res.ExcludePattern();
			_OleDocumentProperties properties = null;
			string fieldName = "";
			string mode = "";
			string indexText = "";
			string indexMode = "";
			string result = "";
			string value = "";
			Match lengthMatch;
			Match modeMatch;
			Match indexMatch;
			string remainder;
			string format;
			int endIndex;
			int startIndex;
			string returnValue;
			try
			{
				if (expression.Contains(Res.BeginBrace()) && expression.Contains(Res.EndBrace()))
				{
					lengthMatch = Regex.Match(expression, fileNamePattern);
					Regex.Match(expression, includePattern);
					modeMatch = Regex.Match(expression, includeExcludePattern);
					indexMatch = Regex.Match(expression, excludePattern);
					remainder = string.Empty;
					format = Res.LoadInfoImporterFormat();
					remainder = expression.Substring(expression.IndexOf(Res.Colon()) + 1);
					fieldName = remainder.Substring(0, remainder.LastIndexOf(Res.ExpressionEnd()));
					// Each matched part starts with one lead character that Remove(0, 1) strips. A
					// missing mode match gives an empty Value, and Remove then throws into the
					// catch.
					mode = modeMatch.Value.Remove(0, 1);
					if (string.Equals(mode, Res.Include(), StringComparison.InvariantCultureIgnoreCase))
					{
						fieldName = fieldName.Replace(Res.IncludeFieldPrefix(), "").Trim();
						// Include mode reads the column with the same name from row.
						value = row[fieldName.Trim()].ToString();
					}
					else if (string.Equals(mode, Res.Exclude(), StringComparison.InvariantCultureIgnoreCase))
					{
						// Exclude mode reads document properties. The first opener is tried; if it
						// fails, the handle is closed and the second opener is tried.
						// isDocumentOpen records the outcome.
						if (TryOpenOleFile(documentPath, format, ref properties))
						{
							isDocumentOpen = true;
						}
						else
						{
							CloseDocumentProperties(properties, Res.LoadInfoImporterFormat());
							isDocumentOpen = TryOpenOleDocument(documentPath, format, ref properties);
						}
						fieldName = fieldName.Replace(Res.ExcludeFieldPrefix(), "");
						string key = fieldName.Trim();
						// Each known key maps to one summary property. The two file time keys come
						// from the file system as short dates instead, and an unknown key leaves
						// value empty.
						if (key == Res.Author())
						{
							value = properties.SummaryProperties.Author;
						}
						else if (key == Res.Category())
						{
							value = properties.SummaryProperties.Category;
						}
						else if (key == Res.Comments())
						{
							value = properties.SummaryProperties.Comments;
						}
						else if (key == Res.Company())
						{
							value = properties.SummaryProperties.Company;
						}
						else if (key == Res.Keywords())
						{
							value = properties.SummaryProperties.Keywords;
						}
						else if (key == Res.Manager())
						{
							value = properties.SummaryProperties.Manager;
						}
						else if (key == Res.Subject())
						{
							value = properties.SummaryProperties.Subject;
						}
						else if (key == Res.Title())
						{
							value = properties.SummaryProperties.Title;
						}
						else if (key == Res.CreationTime())
						{
							value = File.GetCreationTime(documentPath).ToShortDateString();
						}
						else if (key == Res.LastWriteTime())
						{
							value = File.GetLastWriteTime(documentPath).ToShortDateString();
						}
						else if (key == Res.ApplicationName())
						{
							value = properties.SummaryProperties.ApplicationName;
						}
						else if (key == Res.ByteCount())
						{
							value = properties.SummaryProperties.ByteCount.ToString();
						}
						else if (key == Res.CharacterCount())
						{
							value = properties.SummaryProperties.CharacterCount.ToString();
						}
						else if (key == Res.CharacterCountWithSpaces())
						{
							value = properties.SummaryProperties.CharacterCountWithSpaces.ToString();
						}
						else if (key == Res.DateCreated())
						{
							if (properties.SummaryProperties.DateCreated != null)
							{
								value = properties.SummaryProperties.DateCreated.ToString();
							}
							else
							{
								value = "";
							}
						}
						else if (key == Res.DateLastPrinted())
						{
							if (properties.SummaryProperties.DateLastPrinted != null)
							{
								value = properties.SummaryProperties.DateLastPrinted.ToString();
							}
							else
							{
								value = "";
							}
						}
						else if (key == Res.DateLastSaved())
						{
							if (properties.SummaryProperties.DateLastSaved != null)
							{
								value = properties.SummaryProperties.DateLastSaved.ToString();
							}
							else
							{
								value = "";
							}
						}
						else if (key == Res.HiddenSlideCount())
						{
							value = properties.SummaryProperties.HiddenSlideCount.ToString();
						}
						else if (key == Res.LastSavedBy())
						{
							value = properties.SummaryProperties.LastSavedBy;
						}
						else if (key == Res.LineCount())
						{
							value = properties.SummaryProperties.LineCount.ToString();
						}
						else if (key == Res.MultimediaClipCount())
						{
							value = properties.SummaryProperties.MultimediaClipCount.ToString();
						}
						else if (key == Res.NoteCount())
						{
							value = properties.SummaryProperties.NoteCount.ToString();
						}
						else if (key == Res.PageCount())
						{
							value = properties.SummaryProperties.PageCount.ToString();
						}
						else if (key == Res.ParagraphCount())
						{
							value = properties.SummaryProperties.ParagraphCount.ToString();
						}
						else if (key == Res.PresentationFormat())
						{
							value = properties.SummaryProperties.PresentationFormat;
						}
						else if (key == Res.RevisionNumber())
						{
							value = properties.SummaryProperties.RevisionNumber;
						}
						else if (key == Res.SharedDocument())
						{
							value = properties.SummaryProperties.SharedDocument.ToString();
						}
						else if (key == Res.SlideCount())
						{
							value = properties.SummaryProperties.SlideCount.ToString();
						}
						else if (key == Res.Template())
						{
							value = properties.SummaryProperties.Template;
						}
						else if (key == Res.Thumbnail())
						{
							if (properties.SummaryProperties.Thumbnail != null)
							{
								value = properties.SummaryProperties.Thumbnail.ToString();
							}
							else
							{
								value = "";
							}
						}
						else if (key == Res.TotalEditTime())
						{
							value = properties.SummaryProperties.TotalEditTime.ToString();
						}
						else if (key == Res.Version())
						{
							value = properties.SummaryProperties.Version;
						}
						else if (key == Res.WordCount())
						{
							value = properties.SummaryProperties.WordCount.ToString();
						}
						CloseDocumentProperties(properties, Res.LoadInfoImporterFormat());
					}
					else
					{
						// Any other mode uses the field name text itself as the value.
						value = fieldName;
					}
					// The all-text length keeps the whole value. Otherwise, the number after the
					// length part's lead character is the piece length.
					if (string.Equals(lengthMatch.Value, Res.AllText(), StringComparison.InvariantCultureIgnoreCase))
					{
						result = value;
					}
					else
					{
						length = int.Parse(lengthMatch.Value.Remove(0, 1));
						if (!string.IsNullOrEmpty(indexMatch.Value))
						{
							indexMode = indexMatch.Value.Remove(0, 1);
							// The index argument is whatever follows the last index-end marker,
							// trimmed.
							indexText = expression.Substring(expression.LastIndexOf(Res.IndexEnd()) + 1).Trim();
						}
						if (string.Equals(indexMode, Res.StartText(), StringComparison.InvariantCultureIgnoreCase))
						{
							// StartText finds indexText ignoring case and takes length characters
							// starting at it.
							result = value.Substring(value.ToLower().IndexOf(indexText.ToLower()), length);
						}
						else if (string.Equals(indexMode, Res.EndText(), StringComparison.InvariantCultureIgnoreCase))
						{
							// EndText takes length characters ending at the first character of
							// indexText, which is found case-sensitively. For value "abcdef",
							// indexText "d" at position 3 and length 2, the start is 2 and the
							// result is "cd".
							endIndex = value.IndexOf(indexText) - length;
							result = value.Substring(endIndex + 1, length);
						}
						else if (string.Equals(indexMode, Res.FirstIndex(), StringComparison.InvariantCultureIgnoreCase))
						{
							// FirstIndex takes length characters starting at the given zero-based
							// index.
							result = value.Substring(int.Parse(indexText), length);
						}
						else if (string.Equals(indexMode, Res.LastIndex(), StringComparison.InvariantCultureIgnoreCase))
						{
							// LastIndex takes length characters ending at the given index: index 4
							// and length 3 on "abcdef" give start 2 and "cde".
							startIndex = int.Parse(indexText) - length;
							result = value.Substring(startIndex + 1, length);
						}
						else
						{
							// Without an index part, the first length characters are taken.
							result = value.Substring(0, length);
						}
					}
				}
				else
				{
					result = expression;
				}
				returnValue = result;
			}
			catch (Exception ex)
			{
				Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ProcessFieldOperation(), new object[] { expression, ex.Message });
				result = "";
				returnValue = result;
			}
			return returnValue;
		}
		/// <summary>
		/// Receives one row per processed field from ProcessTable: the name, the value, and a
		/// status or error text.
		/// </summary>
		public DataTable PropertiesTable
		{
			get
			{
				return propertiesTable;
			}
			set
			{
				propertiesTable = value;
			}
		}
		/// <summary>
		/// Field list that ProcessTable uses in place of a named data set table when useCachedTable
		/// is true.
		/// </summary>
		public DataTable CachedTable
		{
			get
			{
				return cachedTable;
			}
			set
			{
				cachedTable = value;
			}
		}
		/// <summary>
		/// Evaluates each field row of a field table in record order and returns their values
		/// joined with no separator, recording each field in propertiesTable. errorText ends as the
		/// pending field error or empty. An absent table gives the no-fields message and an empty
		/// result, and any unhandled exception gives its message and an empty result.
		/// </summary>
		public string ProcessTable(string tableName, DataRow row, string context, bool useCachedTable, out string errorText)
		{
			DataRow fieldRow;
			int index;
			string result;
			try
			{
				// The builder and the reserved list are recreated on every call, so nothing
				// carries over from an earlier call.
				resultBuilder = new StringBuilder();
				reservedFields = new List<string>();
				reservedFields.AddRange(new string[] { Res.FileNameField(), Res.FilePathField(), Res.ModifiedDateField(), Res.SizeField(), Res.CreationDateField(), Res.AuthorNameField(), Res.NameField(), Res.NoOfFilesField(), Res.TotalUploadFileSizeField(), Res.CurrentUploadedSizeField(), Res.UploadingFileNameField(), Res.UploadingFilePercentCompleteField(), Res.AllTextField() });
				// Columns are added only when the table has none, so a table supplied with its own
				// columns keeps them.
				if (propertiesTable.Columns.Count == 0)
				{
					PropertiesTable.Columns.Add(Res.KeyCol0());
					PropertiesTable.Columns.Add(Res.KeyCol1());
					PropertiesTable.Columns.Add(Res.KeyCol2());
				}
				if (useCachedTable)
				{
					fieldsTable = CachedTable;
				}
				else
				{
					fieldsTable = fieldsDataSet.Tables[tableName];
				}
				if (fieldsTable != null)
				{
					// The table is keyed on the record id so Rows.Find(index) can fetch rows by
					// position. Ids must run from 0 to Count-1; otherwise Find returns null, the
					// next access throws into the outer catch, and the whole result is lost.
					fieldsTable.PrimaryKey = new DataColumn[] { fieldsTable.Columns[Res.RecordIdColumn()] };
					for (index = 0; index < fieldsTable.Rows.Count; index++)
					{
						currentFieldValue = string.Empty;
						fieldRow = fieldsTable.Rows.Find(index);
						errorText = "";
						currentFieldName = fieldRow[Res.FieldNameColumn()].ToString();
						// The file name field gets no value here, but it still gets a row and adds
						// nothing to the result.
						if (!string.Equals(currentFieldName, Res.FileNameField(), StringComparison.InvariantCultureIgnoreCase))
						{
							if (reservedFields.Contains(currentFieldName))
							{
								try
								{
									// Reserved fields are computed by EvaluateExpression. If it
									// fails, an error row is recorded, the value is emptied and
									// lastError is set.
									currentFieldValue = EvaluateExpression(currentFieldName, fieldRow, row, context);
								}
								catch (Exception ex)
								{
									Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ProcessFieldOperation(), Res.FieldNameLabel() + currentFieldName + Res.MessageSeparator() + ex.Message);
									currentFieldValue = "";
									propertiesTable.Rows.Add(currentFieldName, currentFieldValue, ex.Message);
									lastError = ex.Message;
								}
							}
							else if (currentFieldName != null)
							{
								currentFieldValue = currentFieldName;
								// Other names are literal text unless they carry the include or
								// exclude suffix. In that case, the part before the last dot is
								// read as a document property, and exclude wins when both suffixes
								// are present.
								if (currentFieldName.Contains(Res.IncludeSuffix()))
								{
									currentFieldValue = ReadDocumentProperty(currentFieldName.Substring(0, currentFieldName.LastIndexOf('.')), Res.Include(), row, context);
								}
								if (currentFieldName.Contains(Res.ExcludeSuffix()))
								{
									currentFieldValue = ReadDocumentProperty(currentFieldName.Substring(0, currentFieldName.LastIndexOf('.')), Res.Exclude(), row, context);
								}
							}
						}
						// lastError is cleared only after the loop, so once a field fails, every
						// later field is recorded with that message.
						if (string.IsNullOrEmpty(lastError))
						{
							propertiesTable.Rows.Add(currentFieldName, currentFieldValue, Res.OperationSucceeded());
							errorText = "";
						}
						else
						{
							errorText = lastError;
							propertiesTable.Rows.Add(currentFieldName, currentFieldValue, lastError);
							Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ProcessFieldOperation(), Res.FieldNameLabel() + currentFieldName + Res.MessageSeparator() + lastError);
						}
						resultBuilder.Append(currentFieldValue);
					}
					// The shared error is handed out and then reset, so the next call starts
					// clean.
					errorText = lastError;
					lastError = string.Empty;
					result = resultBuilder.ToString();
				}
				else
				{
					errorText = Res.NoFieldsAvailable();
					result = "";
				}
			}
			catch (Exception ex)
			{
				Logging.LogManager.GetLogWriter().WriteToLog(Res.LoadInformationImporterClass(), Res.ProcessFieldOperation(), ex.Message);
				errorText = ex.Message;
				result = "";
			}
			return result;
		}
	}
}
