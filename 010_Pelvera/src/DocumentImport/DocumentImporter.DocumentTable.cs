/*
 * Builds the importer's metadata table and prefix condition string, then fills one metadata row
 * per document from several sources. BuildDocumentTable runs first: it sets up the table schema in
 * xtsDataTable and stores the expanded template in strTemplateCompleteSignature. For each
 * document, ReplaceDateTokens discards the previous row and copies that template into strCatch
 * with the document's dates filled in. StoreRowValues, CopyRowItems, SetDateColumns and the two
 * property readers then write into the shared qobjdatarow, creating it on first use. Calling
 * ReplaceDateTokens after them would delete their values, and every method catches and logs its
 * own errors.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using System.Text;
using BdcFields;
using DSOFile;
using Evaluation;
using Logging;
using Resources;

namespace DocumentImport
{
	public partial class DocumentImporter : ImportBase, IDocumentMapper, IColumnValueSource, IDisposableSource
	{

        /// <summary>
        /// Builds the metadata table and the file name prefix template with the date range conditions filled in.
        /// </summary>
        private void BuildDocumentTable()
		{
			try
			{
                // The flag is read from configuration only here. Each fill method below checks it
                // again. When it is false, no table is created and no template signature is built
                // in this call.
                blnPreMappingMetaDataExtractionAllowed = AppConfig2.Context.PreMappingExtractionAllowed;
                if (blnPreMappingMetaDataExtractionAllowed)
                {
                    xtsDataTable = new DataTable();
                    if (dataCollection != null)
                    {
                        // Clone copies only the column schema of dataCollection, not its rows, and
                        // replaces the empty table created just above.
                        xtsDataTable = dataCollection.Clone();
                        foreach (DataColumn xds in xtsDataTable.Columns)
                        {
                            // Every cloned column gets the suffix, and the clone keeps the source
                            // column order. That keeps these columns first in the table, in the
                            // same positions as in dataCollection, which CopyRowItems relies on
                            // when it copies values by position.
                            xds.ColumnName = xds.ColumnName + ResourceStrings.MetaDataColumnSuffix();
                        }
                    }

                    string strReplacement, strCondition;
                    int zindexPosition, zindexEndBrace, zrightNode;
                    string strcolumnDisplayName, strColumnusedForPrefixGeneration;
                    // The document property columns are added only when a prefix template is
                    // configured. ReadSummaryProperties and ReadExtendedProperties test the same
                    // condition before writing, and SetDateColumns needs these columns to exist;
                    // otherwise the row indexer throws and its catch logs it.
                    if (columnAutoGenPrefixTemplate != ResourceStrings.EmptyTemplate())
                    {
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.TitleColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.SubjectColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.AuthorColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CategoryColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.KeywordsColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CommentsColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ManagerColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CompanyColumn(), typeof(string)));
                        // The created, modified and accessed columns are typed DateTime, so
                        // SetDateColumns' short date text has to convert to a date for the write
                        // to succeed.
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CreatedDateColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CreatedDateTimeColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ModifiedDateColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ModifiedDateTimeColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.AccessedDateColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.LastAuthorColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CategoryNameColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CheckOutStatusColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.SubFolderNameColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ApplicationNameColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ByteCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CharacterCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.CharacterCountWithSpacesColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.DateCreatedColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.DateLastSavedColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.DateLastPrintedColumn(), typeof(DateTime)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.HiddenSlideCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.LastSavedByColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.LineCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.MultimediaClipCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.NoteCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.PageCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ParagraphCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.PresentationFormatColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.RevisionNumberColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.SharedDocumentColumn(), typeof(bool)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.SlideCountColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.TemplateColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.ThumbnailColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.TotalEditTimeColumn(), typeof(int)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.VersionColumn(), typeof(string)));
                        xtsDataTable.Columns.Add(new DataColumn(ResourceStrings.WordCountColumn(), typeof(int)));
                    }

                    QueryContext zQueryContext;
                    QueryBuilder zQueryBuilder;
                    StringBuilder zFileNames;
                    ReadOnlyCollection<string> strCols;
                    string strColumnValue;
                    DateTime zStartDate, zEndDate;
                    int zindexOfExtraBrace;
                    try
                    {
                        zQueryContext = AppConfig2.Context;
                        zQueryBuilder = zQueryContext.Builder;
                        zFileNames = new StringBuilder();
                        strCols = zQueryBuilder.GetPrefixColumns();
                        // The flag starts true for every build. If GetPrefixColumns returns no
                        // entries it stays true, and only the template check after the loop can
                        // clear it.
                        bln_columnsMatchwithMetaDataOnly = true;
                        // The counter is set before the loop and reset for each entry that ends
                        // with a closing brace.
                        zindexOfExtraBrace = 1;
                        foreach (string strfileNameColumnString in strCols)
                        {
                            // Each entry is expected to hold a column name between a start marker
                            // and an end marker, followed by a value. The start and end positions
                            // are found by their first occurrence in the entry.
                            zindexPosition = strfileNameColumnString.IndexOf(ResourceStrings.ColumnNameStart());
                            zindexEndBrace = strfileNameColumnString.IndexOf(ResourceStrings.ColumnNameEnd());
                            // zrightNode counts the characters from two past the end marker to the
                            // end of the entry. Example: length 20 with the end marker at index 8
                            // gives 20 - (8 + 2) = 10, so the value is taken from index 10 to the
                            // end.
                            zrightNode = strfileNameColumnString.Length - (zindexEndBrace + 2);
                            // The display name is the trimmed text strictly between the two
                            // markers. Example: start at 0 and end at 8 gives Substring(1, 7).
                            strcolumnDisplayName = strfileNameColumnString.Substring(zindexPosition + 1, zindexEndBrace - (zindexPosition + 1)).Trim();
                            if (strfileNameColumnString.EndsWith(ResourceStrings.ClosingBrace()))
                            {
                                // When the entry ends with a closing brace, one character fewer is
                                // taken, which drops that brace. Continuing the example:
                                // Substring(10, 9) instead of Substring(10, 10).
                                strColumnValue = strfileNameColumnString.Substring(zindexEndBrace + 2, zrightNode - 1).Trim();
                                zindexOfExtraBrace = 1;
                                // Each pass re-cuts the value from the original entry, dropping
                                // one more trailing character. The pass repeats as long as the
                                // trimmed value still ends with a closing brace. Example: counter
                                // 2 gives Substring(10, 8), counter 3 gives Substring(10, 7).
                                while (strColumnValue.EndsWith(ResourceStrings.ClosingBrace()))
                                {
                                    zindexOfExtraBrace++;
                                    strColumnValue = strfileNameColumnString.Substring(zindexEndBrace + 2, zrightNode - zindexOfExtraBrace).Trim();
                                }
                            }
                            else
                            {
                                strColumnValue = strfileNameColumnString.Substring(zindexEndBrace + 2, zrightNode).Trim();
                            }
                            // The value must equal a token exactly after trimming. Only the first
                            // matching branch runs, and an entry that matches none is passed
                            // through unchanged below.
                            if (strColumnValue == ResourceStrings.WithinThisWeekToken())
                            {
                                // GetDateRange supplies the range bounds. The replacement joins
                                // both bounds as short date strings, which follow the current
                                // culture, around the column's display name.
                                GetDateRange(DateRangeEnum.WithinThisWeek, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.DateRangePrefix() + zStartDate.ToShortDateString() + ResourceStrings.DateRangeColumnPrefix() +
                                                 strcolumnDisplayName + ResourceStrings.DateRangeColumnSuffix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                // Replace works on the whole original entry, so the markers and
                                // column name stay in the appended condition and only the token
                                // text changes.
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.WithinThisWeekToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.WithinThisMonthToken())
                            {
                                GetDateRange(DateRangeEnum.WithinThisMonth, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.DateRangePrefix() + zStartDate.ToShortDateString() + ResourceStrings.DateRangeColumnPrefix() +
                                                 strcolumnDisplayName + ResourceStrings.DateRangeColumnSuffix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.WithinThisMonthToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.WithinLastWeekToken())
                            {
                                GetDateRange(DateRangeEnum.WithinLastWeek, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.DateRangePrefix() + zStartDate.ToShortDateString() + ResourceStrings.DateRangeColumnPrefix() +
                                                 strcolumnDisplayName + ResourceStrings.DateRangeColumnSuffix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.WithinLastWeekToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.WithinLastMonthToken())
                            {
                                GetDateRange(DateRangeEnum.WithinLastMonth, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.DateRangePrefix() + zStartDate.ToShortDateString() + ResourceStrings.DateRangeColumnPrefix() +
                                                 strcolumnDisplayName + ResourceStrings.DateRangeColumnSuffix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.WithinLastMonthToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.ChangedTodayToken())
                            {
                                // The changed-on cases use only the end date, with no column name,
                                // so zStartDate from GetDateRange is ignored here.
                                GetDateRange(DateRangeEnum.ChangedOnToday, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.ChangedOnPrefix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.ChangedTodayToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.ChangedYesterdayToken())
                            {
                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.ChangedOnPrefix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.ChangedYesterdayToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.LastOneWeekToken())
                            {
                                GetDateRange(DateRangeEnum.LastOneWeek, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.DateRangePrefix() + zStartDate.ToShortDateString() + ResourceStrings.DateRangeColumnPrefix() +
                                                 strcolumnDisplayName + ResourceStrings.DateRangeColumnSuffix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.LastOneWeekToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else if (strColumnValue == ResourceStrings.LastTwoWeeksToken())
                            {
                                GetDateRange(DateRangeEnum.LastTwoWeek, out zStartDate, out zEndDate);
                                strReplacement = ResourceStrings.DateRangePrefix() + zStartDate.ToShortDateString() + ResourceStrings.DateRangeColumnPrefix() +
                                                 strcolumnDisplayName + ResourceStrings.DateRangeColumnSuffix() + zEndDate.ToShortDateString() + ResourceStrings.RangeClose();
                                strCondition = strfileNameColumnString.Replace(ResourceStrings.LastTwoWeeksToken(), strReplacement);
                                zFileNames.Append(strCondition + ResourceStrings.TemplateSeparator());
                            }
                            else
                            {
                                // Entries without a recognised date token are appended as they
                                // are, so the signature keeps every entry in list order, each
                                // followed by the separator.
                                zFileNames.Append(strfileNameColumnString + ResourceStrings.TemplateSeparator());
                            }
                            // This is the same substring as strcolumnDisplayName, computed again
                            // from the entry.
                            strColumnusedForPrefixGeneration = strfileNameColumnString.Substring(zindexPosition + 1, zindexEndBrace - (zindexPosition + 1)).Trim();
                            // The suffix test ignores case. The four exempt columns are the ones
                            // SetDateColumns fills from file data, so only other columns with this
                            // suffix mark the template as needing more than that metadata.
                            if (strColumnusedForPrefixGeneration.EndsWith(ResourceStrings.DisplayNameSuffix(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (strColumnusedForPrefixGeneration != ResourceStrings.LastAuthorColumn() && strColumnusedForPrefixGeneration != ResourceStrings.CategoryNameColumn() && strColumnusedForPrefixGeneration != ResourceStrings.CheckOutStatusColumn() && strColumnusedForPrefixGeneration != ResourceStrings.SubFolderNameColumn())
                                {
                                    bln_columnsMatchwithMetaDataOnly = false;
                                }
                            }
                        }
                        // The flag stays true only if no non-exempt suffixed column was seen and
                        // the template is either the empty template or the library-name template.
                        bln_columnsMatchwithMetaDataOnly = bln_columnsMatchwithMetaDataOnly &&
                                                            ((columnAutoGenPrefixTemplate == ResourceStrings.EmptyTemplate()) ||
                                                            (columnAutoGenPrefixTemplate == ResourceStrings.LibraryNameTemplate()));
                        // Trim removes only leading and trailing white space from the joined text.
                        // The result is the base that ReplaceDateTokens copies for every document.
                        strTemplateCompleteSignature = zFileNames.ToString().Trim();
                    }
                    catch (Exception ex)
                    {
                        // An exception from any entry ends the loop here.
                        // strTemplateCompleteSignature keeps its previous value, and the table
                        // built above stays in place.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.PrefixTemplateErrorMessage(), ex.Message);
                    }
                }
            }
			catch(Exception ex)
			{
				// This outer catch covers the configuration read, the table setup and the column
				// additions; whatever was built before the failure is kept.
				LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.MetaDataTableErrorMessage(), ex.Message);
			}
		}

        /// <summary>
        /// Method to substitute the date values of a remote document into the file name template.
        /// </summary>
        /// <param name="e">The remote document whose values are substituted.</param>
        /// <param name="strFileName">The name of the file.</param>
        private void ReplaceDateTokens(RemoteDocument e, string strFileName)
		{
            // The flag is cleared first, so it ends true only if at least one of the four tokens
            // is found in this call, even when a later step throws.
            bln_isPrefixSubstitued = false;

			try
			{
                // The metadata row left over from the previous document is deleted and released.
                // The next fill method then creates a fresh row with NewRow.
                if (qobjdatarow != null)
                {
                    qobjdatarow.Delete();
                    qobjdatarow = null;
                }
                if (xtsDataTable != null)
                {
                    // Clearing the rows stops rows from an earlier document from remaining in the
                    // table for this one.
                    xtsDataTable.Rows.Clear();
                }

                // strCatch is a per-document working copy. The template signature itself is never
                // changed, so each document starts from the same text.
                strCatch = strTemplateCompleteSignature.ToString();
				DateTime zExtractionBaseDate;
				DataRow zvAttachmentDataRow;
				DataRow zvDataRow; string strTempItemId;
                // The four token checks run in a fixed order. Each later Contains test sees the
                // text already changed by the earlier replacements.
                if (strCatch.Contains(ResourceStrings.CreatedDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						// The Created field is parsed with the invariant culture and treated as
						// UTC. If the value can't be parsed, the current UTC time is used and the
						// document URL is logged.
						if (!DateTime.TryParse(e.GetListItemValue(AppConfig.SourceListName, ResourceStrings.CreatedFieldName()),
							CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out zExtractionBaseDate))
						{
							zExtractionBaseDate = DateTime.UtcNow;
							LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ReplaceTokensErrorMessage(),
								ResourceStrings.CreatedDateParseMessage(), e.FullUrl);
						}
						// One second is added to whichever value was chosen. Example: 10:15:30
						// becomes 10:15:31 before it is formatted.
						zExtractionBaseDate = zExtractionBaseDate.AddSeconds(1);
					}
					else
						zExtractionBaseDate = DateTime.MinValue;
					// A document that doesn't exist gets DateTime.MinValue, with no second added.
					// The value is formatted with the configured DateFormat between the created
					// start and end texts.
					strCatch = strCatch.Replace(ResourceStrings.CreatedDateToken(), ResourceStrings.CreatedReplacementStart() + zExtractionBaseDate.ToString(ResourceStrings.DateFormat()) + ResourceStrings.ReplacementEnd());
				}
				// The item-date tokens take their value from sourceRows rather than from the
				// document's own fields.
				if (strCatch.Contains(ResourceStrings.CreatedItemDateToken()))
				{
					bln_isPrefixSubstitued = true;
					// ResetStatus runs before Exists is read, in this branch only; the modified
					// item branch below reads Exists without it.
					e.ResetStatus();
					if (e.Exists)
					{
						// Find with an object array needs sourceRows to have a two-column primary
						// key matching URL then file name. Without a primary key Find throws, and
						// the catch below logs it.
						zvAttachmentDataRow = sourceRows.Rows.Find(new object[] { e.FullUrl, strFileName });
						// The value in the row's second column is converted to text and used
						// as-is, without DateFormat.
						if (zvAttachmentDataRow != null)
							strTempItemId = zvAttachmentDataRow[1].ToString();
						else
						{
							// With no matching row, the text of DateTime.MinValue in the current
							// culture is used instead, so the token is still replaced.
							DateTime zdate = DateTime.MinValue;
							strTempItemId = zdate.ToString();
						}
					}
					else
					{
						DateTime zdate = DateTime.MinValue;
						strTempItemId = zdate.ToString();
					}
                    strCatch = strCatch.Replace(ResourceStrings.CreatedItemDateToken(), ResourceStrings.CreatedReplacementStart() + strTempItemId + ResourceStrings.ReplacementEnd());
				}
                // Works like the created date: the Modified field is parsed as UTC, the current
                // UTC time is used when parsing fails, one second is added, and a missing document
                // gets MinValue.
                if (strCatch.Contains(ResourceStrings.ModifiedDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						if (!DateTime.TryParse(e.GetListItemValue(AppConfig.SourceListName, ResourceStrings.ModifiedFieldName()),
							CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out zExtractionBaseDate))
						{
							zExtractionBaseDate = DateTime.UtcNow;
							LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ReplaceTokensErrorMessage(),
								ResourceStrings.ModifiedDateParseMessage(), e.FullUrl);
						}
                        zExtractionBaseDate = zExtractionBaseDate.AddSeconds(1);
					}
					else
						zExtractionBaseDate = DateTime.MinValue;
					strCatch = strCatch.Replace(ResourceStrings.ModifiedDateToken(), ResourceStrings.ModifiedReplacementStart() + zExtractionBaseDate.ToString(ResourceStrings.DateFormat()) + ResourceStrings.ReplacementEnd());
				}
                // Looks up the same two-part key as the created item branch, but without calling
                // ResetStatus first.
                if (strCatch.Contains(ResourceStrings.ModifiedItemDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						zvDataRow = sourceRows.Rows.Find(new object[] { e.FullUrl, strFileName });
						if (zvDataRow != null)
							strTempItemId = zvDataRow[1].ToString();
						else
						{
							DateTime zdate = DateTime.MinValue;
							strTempItemId = zdate.ToString();
						}
					}
					else
					{
						DateTime zdate = DateTime.MinValue;
						strTempItemId = zdate.ToString();
					}
                    strCatch = strCatch.Replace(ResourceStrings.ModifiedItemDateToken(), ResourceStrings.ModifiedReplacementStart() + strTempItemId + ResourceStrings.ReplacementEnd());
				}
			}
			catch(Exception ex)
			{
                // Any failure leaves strCatch with only the replacements made before the
                // exception, and bln_isPrefixSubstitued as set up to that point.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ReplaceTokensErrorMessage(), ex.Message);
			}
		}



        /// <summary>
        /// Method to substitute the date values of a list item into the file name template.
        /// </summary>
        /// <param name="e">The list item whose values are substituted.</param>
        /// <param name="strFileName">The name of the file.</param>
        private void ReplaceDateTokens(SharePointItem e, string strFileName)
		{
			// Same steps as the RemoteDocument overload, except that fields are read with
			// GetFieldValue, DisplayUrl is used for logging and for the sourceRows key, and
			// ResetStatus is never called.
			bln_isPrefixSubstitued = false;
            try
            {
                if (qobjdatarow != null)
                {
                    qobjdatarow.Delete();
                    qobjdatarow = null;
                }
                if (xtsDataTable != null)
                {
                    xtsDataTable.Rows.Clear();
                }
                strCatch = strTemplateCompleteSignature.ToString();
				DateTime zExtractionBaseDate;
				DataRow zvAttachmentDataRow;
				DataRow zvDataRow; string strTempItemId;
                if (strCatch.Contains(ResourceStrings.CreatedDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						if (!DateTime.TryParse(e.GetFieldValue(AppConfig.SourceListName, ResourceStrings.CreatedFieldName()),
							CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out zExtractionBaseDate))
						{
							zExtractionBaseDate = DateTime.UtcNow;
							LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ReplaceTokensErrorMessage(),
								ResourceStrings.CreatedDateParseMessage(), e.DisplayUrl);
						}
						zExtractionBaseDate = zExtractionBaseDate.AddSeconds(1);
					}
					else
						zExtractionBaseDate = DateTime.MinValue;
                    strCatch = strCatch.Replace(ResourceStrings.CreatedDateToken(), ResourceStrings.CreatedReplacementStart() + zExtractionBaseDate.ToString(ResourceStrings.DateFormat()) + ResourceStrings.ReplacementEnd());
				}
				if (strCatch.Contains(ResourceStrings.CreatedItemDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						// The key is DisplayUrl plus the file name, so sourceRows must have been
						// keyed by that URL form for a match.
						zvAttachmentDataRow = sourceRows.Rows.Find(new object[] { e.DisplayUrl, strFileName });
						if (zvAttachmentDataRow != null)
							strTempItemId = zvAttachmentDataRow[1].ToString();
						else
						{
							DateTime zdate = DateTime.MinValue;
							strTempItemId = zdate.ToString();
						}
					}
					else
					{
						DateTime zdate = DateTime.MinValue;
						strTempItemId = zdate.ToString();
					}
					strCatch = strCatch.Replace(ResourceStrings.CreatedItemDateToken(), ResourceStrings.CreatedReplacementStart() + strTempItemId + ResourceStrings.ReplacementEnd());
				}
				if (strCatch.Contains(ResourceStrings.ModifiedDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						if (!DateTime.TryParse(e.GetFieldValue(AppConfig.SourceListName, ResourceStrings.ModifiedFieldName()),
							CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out zExtractionBaseDate))
						{
							zExtractionBaseDate = DateTime.UtcNow;
							LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ReplaceTokensErrorMessage(),
								ResourceStrings.ModifiedDateParseMessage(), e.DisplayUrl);
						}
						zExtractionBaseDate = zExtractionBaseDate.AddSeconds(1);
					}
					else
						zExtractionBaseDate = DateTime.MinValue;
					strCatch = strCatch.Replace(ResourceStrings.ModifiedDateToken(), ResourceStrings.ModifiedReplacementStart() + zExtractionBaseDate.ToString(ResourceStrings.DateFormat()) + ResourceStrings.ReplacementEnd());
				}
				if (strCatch.Contains(ResourceStrings.ModifiedItemDateToken()))
				{
					bln_isPrefixSubstitued = true;
					if (e.Exists)
					{
						zvDataRow = sourceRows.Rows.Find(new object[] { e.DisplayUrl, strFileName });
						if (zvDataRow != null)
							strTempItemId = zvDataRow[1].ToString();
						else
						{
							DateTime zdate = DateTime.MinValue;
							strTempItemId = zdate.ToString();
						}
					}
					else
					{
						DateTime zdate = DateTime.MinValue;
						strTempItemId = zdate.ToString();
					}
					strCatch = strCatch.Replace(ResourceStrings.ModifiedItemDateToken(), ResourceStrings.ModifiedReplacementStart() + strTempItemId + ResourceStrings.ReplacementEnd());
				}
			}
			catch(Exception ex)
			{
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ReplaceTokensErrorMessage(), ex.Message);
			}
		}



        /// <summary>
        /// Method to store the metadata values of the given datarows in the metadata row.
        /// </summary> 	
        /// <param name="e">An array of datarows is passed as a parameter.</param>
        private void StoreRowValues(DataRow[] e)
		{
            // Each fill method does nothing unless BuildDocumentTable enabled extraction, and each
            // writes only into the single shared row.
            if (blnPreMappingMetaDataExtractionAllowed == true)
            {
                try
                {
                    if (xtsDataTable != null)
                    {
                        // NewRow creates a row with this table's schema but doesn't add it to the
                        // table; the row is only held in qobjdatarow.
                        if (qobjdatarow == null) { qobjdatarow = xtsDataTable.NewRow(); }
                        // A null array still leaves a created, empty row.
                        if (e != null)
                        {
                            foreach (DataRow zrow in e)
                            {
                                // For each mapping row, the column named by its display name plus
                                // the mapped suffix gets the display name text itself. A name with
                                // no such column makes the indexer throw, which ends the loop and
                                // is logged.
                                qobjdatarow[zrow[ResourceStrings.DisplayNameColumn()].ToString() + ResourceStrings.MappedColumnSuffix()] = zrow[ResourceStrings.DisplayNameColumn()].ToString();
                            }
                        }
                    }
                }
                catch (Exception e2)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.StoreRowValuesErrorMessage(), e2.Message);
                }
            }
		}


        /// <summary>
        /// Copies all values of a row into the shared metadata row by position, creating that row
        /// first if needed.
        /// </summary>
        private void CopyRowItems(DataRow e)
        {
            if (blnPreMappingMetaDataExtractionAllowed == true)
            {
                try
                {
                    if (xtsDataTable != null)
                    {
                        if (qobjdatarow == null) { qobjdatarow = xtsDataTable.NewRow(); }
                        if (e != null)
                        {
                            object[] zcolumnVals = e.ItemArray;
                            // Setting ItemArray assigns values in column order, so the source
                            // row's columns must line up with the cloned columns at the start of
                            // the table. An array longer than the column count throws and is
                            // logged.
                            qobjdatarow.ItemArray = zcolumnVals;
                        }
                    }
                }
                catch (Exception e2)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.CopyRowErrorMessage(), e2.Message);
                }
            }
        }

        /// <summary>Method to store the file dates, the category and the name part in the metadata row.</summary>
        /// <param name="date">The creation date.</param>
        /// <param name="lastModifiedDate">The last modification date.</param>
        /// <param name="lastAccessDate">The last access date.</param>
        /// <param name="snipetforgingFileName">The value stored as sub folder or as last author.</param>
        /// <param name="Category">The category path.</param>
        /// <param name="close">Whether the value is stored as sub folder.</param>
        private void SetDateColumns(DateTime date, DateTime lastModifiedDate, DateTime lastAccessDate, string snipetforgingFileName, string Category, bool close)
		{

            // Writes the file dates, checkout status, category and one name value. These columns
            // exist only when BuildDocumentTable added the metadata columns.
            if (blnPreMappingMetaDataExtractionAllowed == true)
            {
                try
                {
                    if (xtsDataTable != null)
                    {
                        if (qobjdatarow == null) { qobjdatarow = xtsDataTable.NewRow(); }
                        // The date-only columns receive short date text, while the date-time
                        // columns receive the value converted to UTC. The accessed date has no
                        // date-time column.
                        qobjdatarow[ResourceStrings.CreatedDateColumn()] = date.ToShortDateString();
                        qobjdatarow[ResourceStrings.CreatedDateTimeColumn()] = date.ToUniversalTime();
                        qobjdatarow[ResourceStrings.ModifiedDateColumn()] = lastModifiedDate.ToShortDateString();
                        qobjdatarow[ResourceStrings.ModifiedDateTimeColumn()] = lastModifiedDate.ToUniversalTime();
                        qobjdatarow[ResourceStrings.AccessedDateColumn()] = lastAccessDate.ToShortDateString();
                        // checkOutStatus is a field set outside these methods; its current value
                        // is copied into the int column.
                        qobjdatarow[ResourceStrings.CheckOutStatusColumn()] = checkOutStatus;
                        // A category of two or more characters loses its first character. Example:
                        // "ABC" is stored as "BC", while "" and "A" are stored unchanged. A null
                        // category throws at the Length check and is logged.
                        if (Category != "" && Category.Length >= 2)
                        {
                            qobjdatarow[ResourceStrings.CategoryNameColumn()] = Category.Substring(1);
                        }
                        else
                        {
                            qobjdatarow[ResourceStrings.CategoryNameColumn()] = Category;
                        }
                        // Both columns are cleared first, so the one not chosen below is empty
                        // rather than holding the previous document's value.
                        qobjdatarow[ResourceStrings.SubFolderNameColumn()] = string.Empty;
                        qobjdatarow[ResourceStrings.LastAuthorColumn()] = string.Empty;
                        // The close flag chooses the column: true stores the name as sub folder
                        // name, false as last author.
                        if (close)
                        {
                            qobjdatarow[ResourceStrings.SubFolderNameColumn()] = snipetforgingFileName;
                        }
                        else
                        {
                            qobjdatarow[ResourceStrings.LastAuthorColumn()] = snipetforgingFileName;
                        }
                    }
                }
                catch (Exception e2)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.SetDatesErrorMessage(), e2.Message);
                }
            }

		}

        /// <summary>Method to read the summary properties of the document into the metadata row.</summary>
        private void ReadSummaryProperties(string strFilePath)
		{
            // Reads the document's summary section into the metadata row. It opens the property
            // set, copies eight text properties, and always closes the set again.
            if (blnPreMappingMetaDataExtractionAllowed == true)
            {
                DSOFile._OleDocumentProperties zvdoc = null;

                string stringName = ResourceStrings.SummaryPropertiesSection();
                try
                {

                    // If the first open attempt reports failure, whatever zvdoc holds is closed
                    // and a second attempt is made with TryOpenOleDocument. Its result isn't
                    // checked; HasReadableSummaryProperties decides below whether reading
                    // continues.
                    if ((!TryOpenOleFile(strFilePath, stringName, ref zvdoc)))
                    {
                        CloseDocumentProperties(zvdoc, string.Format(ResourceStrings.PropertiesCloseMessage(), stringName, strFilePath));
                        TryOpenOleDocument(strFilePath, stringName, ref zvdoc);
                    }
                    try
                    {
                        // Writes happen only when the property columns were added, that is, when a
                        // template is configured and the table exists.
                        if (columnAutoGenPrefixTemplate != ResourceStrings.EmptyTemplate() && xtsDataTable != null)
                        {
                            if (qobjdatarow == null) { qobjdatarow = xtsDataTable.NewRow(); }
                            // If the properties can't be read, the row is still created but the
                            // eight columns stay unset.
                            if (HasReadableSummaryProperties(zvdoc))
                            {
                                qobjdatarow[ResourceStrings.TitleColumn()] = zvdoc.SummaryProperties.Title;
                                qobjdatarow[ResourceStrings.SubjectColumn()] = zvdoc.SummaryProperties.Subject;
                                qobjdatarow[ResourceStrings.AuthorColumn()] = zvdoc.SummaryProperties.Author;
                                qobjdatarow[ResourceStrings.CategoryColumn()] = zvdoc.SummaryProperties.Category;
                                qobjdatarow[ResourceStrings.KeywordsColumn()] = zvdoc.SummaryProperties.Keywords;
                                qobjdatarow[ResourceStrings.CommentsColumn()] = zvdoc.SummaryProperties.Comments;
                                qobjdatarow[ResourceStrings.ManagerColumn()] = zvdoc.SummaryProperties.Manager;
                                qobjdatarow[ResourceStrings.CompanyColumn()] = zvdoc.SummaryProperties.Company;
                            }
                        }
                    }
                    catch (Exception e2)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.SummaryPropertiesSection(), e2.Message);
                    }
                }
                catch (Exception e2)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.SummaryPropertiesSection(), e2.Message);
                }
                finally
                {
                    // The property set is closed in every path, including after errors; an
                    // exception thrown by this close isn't caught here.
                    CloseDocumentProperties(zvdoc, string.Format(ResourceStrings.PropertiesCloseMessage(), stringName, strFilePath));
                }
            }
		}

        /// <summary>Method to read the extended properties of the document into the metadata row.</summary>
        private void ReadExtendedProperties(string strFilePath)
		{
            // Reads the extended statistics of the document into the metadata row. It uses the
            // same two-step open and the same gates as ReadSummaryProperties, with nested catches
            // so that one failing group doesn't stop the others.
            if (blnPreMappingMetaDataExtractionAllowed == true)
            {
                DSOFile._OleDocumentProperties zvdoc = null;

                string stringName = ResourceStrings.ExtendedPropertiesSection();
                try
                {
                    try
                    {
                        // The same fallback is used as for the summary section: close, then one
                        // more open attempt whose result is left to the readability check below.
                        if ((!TryOpenOleFile(strFilePath, stringName, ref zvdoc)))
                        {
                            CloseDocumentProperties(zvdoc, string.Format(ResourceStrings.PropertiesCloseMessage(), stringName, strFilePath));
                            TryOpenOleDocument(strFilePath, stringName, ref zvdoc);
                        }
                        try
                        {
                            if (columnAutoGenPrefixTemplate != ResourceStrings.EmptyTemplate() && xtsDataTable != null)
                            {
                                if (qobjdatarow == null) { qobjdatarow = xtsDataTable.NewRow(); }
                                // Readability is tested with HasReadableSummaryProperties, and all
                                // extended values are read through the SummaryProperties object.
                                if (HasReadableSummaryProperties(zvdoc))
                                {
                                    try
                                    {
                                        // This variable is reused by all three date parses; each
                                        // parse that fails simply leaves its column unset.
                                        DateTime zvOutDateVal = System.DateTime.MinValue;
                                        qobjdatarow[ResourceStrings.ApplicationNameColumn()] = zvdoc.SummaryProperties.ApplicationName;
                                        qobjdatarow[ResourceStrings.ByteCountColumn()] = zvdoc.SummaryProperties.ByteCount;
                                        qobjdatarow[ResourceStrings.CharacterCountColumn()] = zvdoc.SummaryProperties.CharacterCount;
                                        qobjdatarow[ResourceStrings.CharacterCountWithSpacesColumn()] = zvdoc.SummaryProperties.CharacterCountWithSpaces;
                                        // The three dates have their own try block, so a failure
                                        // here is logged and the counts below are still written.
                                        try
                                        {
                                            // A date that isn't null is turned into text and
                                            // parsed with the current culture; only a successful
                                            // parse writes the short date text to the column.
                                            if (zvdoc.SummaryProperties.DateCreated != null && DateTime.TryParse(zvdoc.SummaryProperties.DateCreated.ToString(), out zvOutDateVal))
                                            {
                                                qobjdatarow[ResourceStrings.DateCreatedColumn()] = zvOutDateVal.ToShortDateString();
                                            }
                                            if (zvdoc.SummaryProperties.DateLastSaved != null && DateTime.TryParse(zvdoc.SummaryProperties.DateLastSaved.ToString(), out zvOutDateVal))
                                            {
                                                qobjdatarow[ResourceStrings.DateLastSavedColumn()] = zvOutDateVal.ToShortDateString();
                                            }
                                            if (zvdoc.SummaryProperties.DateLastPrinted != null && DateTime.TryParse(zvdoc.SummaryProperties.DateLastPrinted.ToString(), out zvOutDateVal))
                                            {
                                                qobjdatarow[ResourceStrings.DateLastPrintedColumn()] = zvOutDateVal.ToShortDateString();
                                            }

                                        }
                                        catch (Exception eException)
                                        {
                                            // Date failures go to the separate properties log,
                                            // with both the section name and a date-specific
                                            // message.
                                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.PropertiesLogFileName(), ResourceStrings.ExtendedPropertiesSection(), ResourceStrings.DatePropertiesErrorMessage(), eException.Message);
                                        }
                                        // The fields are written in order. If one assignment
                                        // throws, the fields after it stay unset while the earlier
                                        // ones keep their values.
                                        qobjdatarow[ResourceStrings.HiddenSlideCountColumn()] = zvdoc.SummaryProperties.HiddenSlideCount;
                                        qobjdatarow[ResourceStrings.LastSavedByColumn()] = zvdoc.SummaryProperties.LastSavedBy;
                                        qobjdatarow[ResourceStrings.LineCountColumn()] = zvdoc.SummaryProperties.LineCount;
                                        qobjdatarow[ResourceStrings.MultimediaClipCountColumn()] = zvdoc.SummaryProperties.MultimediaClipCount;
                                        qobjdatarow[ResourceStrings.NoteCountColumn()] = zvdoc.SummaryProperties.NoteCount;
                                        qobjdatarow[ResourceStrings.PageCountColumn()] = zvdoc.SummaryProperties.PageCount;
                                        qobjdatarow[ResourceStrings.ParagraphCountColumn()] = zvdoc.SummaryProperties.ParagraphCount;
                                        qobjdatarow[ResourceStrings.PresentationFormatColumn()] = zvdoc.SummaryProperties.PresentationFormat;
                                        qobjdatarow[ResourceStrings.RevisionNumberColumn()] = zvdoc.SummaryProperties.RevisionNumber;
                                        qobjdatarow[ResourceStrings.SharedDocumentColumn()] = zvdoc.SummaryProperties.SharedDocument;
                                        qobjdatarow[ResourceStrings.SlideCountColumn()] = zvdoc.SummaryProperties.SlideCount;
                                        qobjdatarow[ResourceStrings.TemplateColumn()] = zvdoc.SummaryProperties.Template;
                                        qobjdatarow[ResourceStrings.ThumbnailColumn()] = zvdoc.SummaryProperties.Thumbnail;
                                        qobjdatarow[ResourceStrings.TotalEditTimeColumn()] = zvdoc.SummaryProperties.TotalEditTime;
                                        qobjdatarow[ResourceStrings.VersionColumn()] = zvdoc.SummaryProperties.Version;
                                        qobjdatarow[ResourceStrings.WordCountColumn()] = zvdoc.SummaryProperties.WordCount;
                                    }
                                    catch (Exception e2)
                                    {
                                        // This catch covers the application name, the counts and
                                        // the remaining fields, and also logs to the separate
                                        // properties log.
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.PropertiesLogFileName(), ResourceStrings.ExtendedPropertiesSection(), ResourceStrings.ExtendedPropertiesErrorMessage(), e2.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception e2)
                        {
                            // Catches failures in the gate checks or in creating the row, after
                            // the property set was opened.
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ExtendedPropertiesSection(), e2.Message);
                        }
                    }
                    catch (Exception e2)
                    {
                        // Catches failures from the open attempts themselves; the finally below
                        // still closes whatever zvdoc holds.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogFileName(), ResourceStrings.ExtendedPropertiesSection(), e2.Message);
                    }
                }
                finally
                {
                    // The close runs in every path, as in ReadSummaryProperties, so a property set
                    // opened for this file isn't left open between documents.
                    CloseDocumentProperties(zvdoc, string.Format(ResourceStrings.PropertiesCloseMessage(), stringName, strFilePath));
                }
            }

		}
	}
}
