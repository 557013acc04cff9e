/*
 * Formats one exported column value per call and writes it as a cell through ExcelAccessStreamer,
 * after InitializeExport has rebuilt the column view, the column-type table and the progress
 * labels for a new output. FormatColumnValue compares the column type against a chain of
 * StringTable keys. It either writes the raw value or sends it to one helper: ExpandPlaceholders,
 * FormatDateTime, LookupDirectoryPrincipal, ConvertUserDisplay, ResolveFieldToken,
 * ResolveFieldDisplay or ResolveProfileValue. Each helper reports failures into the shared
 * completeErrorReport under the column name held in lastappendcolumn and returns the unformatted
 * value instead. InitializeExport leaves ExcelAccessStreamer null, so a streamer has to be in
 * place before FormatColumnValue runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Schema;
using System.Collections;
using System.Collections.Specialized;
using System.Web;
using System.Net;
using System.DirectoryServices.AccountManagement;
using Diagnostics;
using ExportHostModel;
using ExportSettingsModel;
using RemoteSiteModel;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        /// <summary>
        /// Tears down the previous output's streamer, column view and client context, then builds a
        /// fresh ColumnCollectionView into the caller's excelAccess variable through the ref
        /// parameter. When metadata columns are exported, it also rebuilds columntypecollection and
        /// the progress labels. If building the table throws, the error is logged and the labels
        /// are still set in the finally block.
        /// </summary>
        private void InitializeExport(RemoteSiteModel.ExportContext siteDetail, ref ColumnCollectionView excelAccess, bool isexportPhysicalfile)
        {
            // The stopwatch report is produced before anything is disposed, and only for
            // physical-file exports.
            if (isexportPhysicalfile == true)
            {
                StopwatchReport();
            }
            // Close and dispose come before the new view is created, so no earlier writer or view
            // is still open when the replacement is built.
            if (ExcelAccessStreamer != null)
            {
                ExcelAccessStreamer.Close();
                ExcelAccessStreamer = null;
            }
            if (excelAccess != null)
            {
                excelAccess.Dispose();
                excelAccess = null;
            }
            if (clientContext != null)
            {
                clientContext.Dispose();
                clientContext = null;
            }
            // The final constructor flag is true when the metadata type is View. It is also true
            // for a physical-file export that creates no metadata file and whose view option is
            // anything other than DoNotExportView. Every other combination gets false.
            if (ExportSettings.Metadata.MetadataType == MetadataOptions.ExportMetadataType.View ||
                (ExportSettings.FileOptions.ExportPhysicalFile == true
                && ExportSettings.Metadata.CreateMetadataFile == false
                && ExportSettings.ViewOptions.ViewOptionType != ViewOptions.ExportViewOption.DoNotExportView
                ))
            {
                excelAccess = new ColumnCollectionView(siteDetail, ExportSettings.Metadata.MetadataColumns.AsReadOnly(), ExportSettings.Metadata.ExportMetadataColumns, true);
            }
            else
            {
                excelAccess = new ColumnCollectionView(siteDetail, ExportSettings.Metadata.MetadataColumns.AsReadOnly(), ExportSettings.Metadata.ExportMetadataColumns, false);
            }
            // metadataFilePath is read from the new view and later gates the label setup in the
            // finally block.
            metadataFilePath = excelAccess.OutputFilePath;
            // With DoNotExport, columntypecollection is neither cleared nor rebuilt and no
            // progress labels are set; only the view is replaced.
            if (ExportSettings.Metadata.ExportMetadataColumns != MetadataOptions.ExportMetadataColumnsOptions.DoNotExport)
            {
                if (columntypecollection != null)
                {
                    columntypecollection.Clear();
                    columntypecollection = null;
                }
                try
                {
                    // The table is keyed by each definition's GetMetadataColumn() value and maps
                    // it to a ColumnInfo built from that definition.
                    columntypecollection = new Hashtable();
                    // based on column type, formatting of content.
                    foreach (ColumnDefinition columninfo in excelAccess.MetadataColumnList)
                    {
                        // When two definitions share a metadata column key, the first one in
                        // MetadataColumnList is kept and later ones are skipped, so Add never
                        // throws on a duplicate.
                        if (!columntypecollection.ContainsKey(columninfo.GetMetadataColumn()))
                        {
                            columntypecollection.Add(columninfo.GetMetadataColumn(), new ColumnInfo(columninfo));
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText184(), new object[] { StringTable.ReadText185(), ex.Message });
                }
                finally
                {
                    // The finally block runs even after a failure while building the table, so
                    // labels and the progress row are still prepared whenever the view produced an
                    // output path.
                    if (!string.IsNullOrEmpty(metadataFilePath))
                    {
                        metadatafolderpath = siteDetail.FolderToSaveOutput();
                        // Both totals are set to 1, so progress counts this export as a single
                        // item.
                        dynamiccounttotal = 1;
                        filename = siteDetail.GetFileName();
                        lblcopyfilename = siteDetail.GetFileName();
                        NoofSites_NoofitemsTotal = 1;
                        lblcopysitename = metadataFilePath;
                        UploadedFile = StringTable.ReadText186() + siteDetail.GetFileName() + StringTable.ReadUploadSuffix();
                        Logfilepath();
                        // lblcopysitename is set again after Logfilepath(), so the row added next
                        // carries metadataFilePath even if Logfilepath changes that field.
                        lblcopysitename = metadataFilePath;
                        // Adds or updates the progress row for this file with the current
                        // sizecopiedsofar and zero for the four remaining counters.
                        AddOrUpdateItemRow(lblcopyfilename, sizecopiedsofar, 0, 0, 0, 0);
                    }
                }
            }
        }

        /// <summary>
        /// True only when the license check passes, the job is ready and it has not been stopped.
        /// Evaluation short-circuits, so the readiness flags are not read when the license check
        /// fails.
        /// </summary>
        private bool CanExport
        {
            get
            {
                return LicenseChecker.IsLicensed() && isReady && !isStopped;
            }
        }

        /// <summary>
        /// Converts a byte count to whole kilobytes for display. Zero or negative gives 0, anything
        /// up to and including 1024 gives 1, and larger sizes are divided by 1024 and rounded. For
        /// example 3000 gives 2.93, which rounds to 3, while 2560 gives 2.5, which Math.Round's
        /// default to-even rule turns into 2.
        /// </summary>
        private double ToKilobyteCount(double size)
        {
            if (size <= 0d)
            {
                return 0d;
            }
            if (size > 1024d)
            {
                return Math.Round(size / 1024d);
            }
            return 1d;
        }

        /// <summary>
        /// Appends name to basePath, inserting the ReadText183 separator unless the path is empty
        /// or already ends with the ReadStringAt13914Len2 text. With an empty basePath the result
        /// is just name.
        /// </summary>
        private string JoinPath(string basePath, string name)
        {
            string path = basePath;
            if (path != string.Empty && !path.EndsWith(StringTable.ReadStringAt13914Len2()))
            {
                path += StringTable.ReadText183();
            }
            path += name;
            return path;
        }

        /// <summary>
        /// Builds a five-line header from fixed StringTable texts, each line ended by a newline. A
        /// failure is logged rather than thrown.
        /// </summary>
        private string BuildReportHeader()
        {
            StringBuilder header = null;
            try
            {
                header = new StringBuilder();
                header.AppendLine(StringTable.ReadText177());
                header.AppendLine(StringTable.ReadText178());
                header.AppendLine(StringTable.ReadText179());
                header.AppendLine(StringTable.ReadText180());
                header.AppendLine(StringTable.ReadText181());
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText182(), ex.Message);
            }
            return header.ToString();
        }

        /// <summary>
        /// Decodes percent-escapes in value. If Uri.UnescapeDataString throws, for example on null,
        /// the failure is logged and HttpUtility.UrlDecode is tried instead. If that also throws,
        /// an empty string is returned.
        /// </summary>
        private string UnescapeValue(string value)
        {
            string result = string.Empty;
            try
            {
                result = Uri.UnescapeDataString(value);
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText176(), new object[] { value, ex.Message });
                try
                {
                    // Unlike UnescapeDataString, UrlDecode also turns '+' into a space, so the
                    // fallback can give different text for the same input.
                    result = HttpUtility.UrlDecode(value);
                }
                catch (Exception)
                {
                    result = string.Empty;
                }
            }
            return result;
        }

        public bool IsEnabled
        {
            get
            {
                return isEnabled;
            }
            set
            {
                isEnabled = value;
            }
        }

        /// <summary>
        /// Dispatches on columnType to pick how sVal is formatted, then writes exactly one cell per
        /// successful branch. The first matching key in the chain wins. Unknown types, and several
        /// plain types, are written unchanged. customFormat from metadataformats selects the
        /// variant within a branch.
        /// </summary>
        private void FormatColumnValue(string columnType, string sVal, ColumnDefinition columnDefinition, MetadataFormats metadataformats)
        {
            string tempstr = string.Empty;
            // Set before any formatting, so every helper that adds to completeErrorReport names
            // this column and skips it if the report already mentions it.
            lastappendcolumn = metadataformats.columnName;
            try
            {
                StringCollection lc;
                if (columnType == StringTable.ReadStringAt9142Len8())
                {
                    ExcelAccessStreamer.WriteCell(sVal);
                }
                else if (columnType == StringTable.ReadStringAt43936Len8())
                {
                    // HTML entities are decoded only when the streamer reports IsList. The
                    // ReadText170 format then strips tags, and every other format writes the
                    // decoded or raw text as is.
                    if (ExcelAccessStreamer.IsList)
                    {
                        sVal = HttpUtility.HtmlDecode(sVal);
                    }
                    if (metadataformats.customFormat.Equals(StringTable.ReadText170()))
                    {
                        ExcelAccessStreamer.WriteCell(StripHtmlTags(sVal));
                    }
                    else if (metadataformats.customFormat.Equals(StringTable.ReadText171()))
                    {
                        ExcelAccessStreamer.WriteCell(sVal);
                    }
                    else
                    {
                        ExcelAccessStreamer.WriteCell(sVal);
                    }
                }
                else if (columnType == StringTable.ReadStringAt5960Len12())
                {
                    // Single-lookup values are matched against the column's lookup values to get a
                    // 1-based position, which ExpandPlaceholders receives as Counting.
                    lc = columnDefinition.GetLookupFieldValues();
                    tempstr = sVal.Replace(StringTable.ReadText114(), StringTable.ReadText172()).TrimEnd(new char[] { ';' });
                    // Counting starts at 1 and grows for each non-matching entry until a match
                    // stops it. For values [a, b, c], "b" gives 2, and a value not in the list
                    // gives 4, one past the end.
                    int Counting = 1;
                    foreach (string lookupvalue in lc)
                    {
                        if (lookupvalue.Equals(tempstr))
                        {
                            break;
                        }
                        Counting++;
                    }
                    ExcelAccessStreamer.WriteCell(ExpandPlaceholders(tempstr, metadataformats.customFormat, columnDefinition, Counting.ToString()));
                }
                else if (columnType == StringTable.ReadText128())
                {
                    lc = columnDefinition.GetLookupFieldValues();
                    // For multi-value lookups the leading ';' is trimmed and the text is split on
                    // ';'. The loop stops before the last element, so with a trailing ';' the
                    // empty tail is never formatted. Empty elements are skipped, and each
                    // remaining element gets its own 1-based position.
                    tempstr = sVal.Replace(StringTable.ReadText114(), StringTable.ReadText172()).TrimStart(new char[] { ';' });
                    string[] multilookup = tempstr.Split(new char[] { ';' });

                    tempstr = string.Empty;
                    for (int i = 0; i < multilookup.Count() - 1; i++)
                    {
                        int Count = 1;
                        if (!string.IsNullOrEmpty(multilookup[i]))
                        {
                            foreach (string lookupvalue in lc)
                            {
                                if (lookupvalue.Equals(multilookup[i]))
                                {
                                    break;
                                }
                                Count++;
                            }
                            // Each formatted piece is combined with the running text through the
                            // ReadText173 format, and the leading ';' left over from the first
                            // combination is trimmed before writing.
                            tempstr = string.Format(StringTable.ReadText173(), tempstr, ExpandPlaceholders(multilookup[i], metadataformats.customFormat, columnDefinition, Count.ToString()));
                        }
                    }
                    ExcelAccessStreamer.WriteCell(tempstr.TrimStart(new char[] { ';' }));
                }
                else if (columnType == StringTable.ReadColumnTypeKey04())
                {
                    ExcelAccessStreamer.WriteCell(sVal);
                }
                else if (columnType == StringTable.ReadColumnTypeKey05() || columnType == StringTable.ReadStringAt37310Len26())
                {
                    // Both date-type keys share one path; text that fails to parse is written
                    // unchanged.
                    ExcelAccessStreamer.WriteCell(FormatDateTime(metadataformats.customFormat, sVal));
                }
                else if (columnType == StringTable.ReadStringAt5944Len12())
                {
                    ExcelAccessStreamer.WriteCell(ExpandPlaceholders(sVal, metadataformats.customFormat, columnDefinition, string.Empty));
                }
                else if (columnType == StringTable.ReadText129())
                {
                    // Same split-and-skip-last pattern as multi-lookup, but every element is
                    // expanded and no position is passed to ExpandPlaceholders.
                    string containMetaData = sVal.Replace(StringTable.ReadText114(), StringTable.ReadText172()).TrimStart(new char[] { ';' });
                    string[] multivalues = containMetaData.Split(new char[] { ';' });
                    containMetaData = string.Empty;
                    for (int i = 0; i < multivalues.Count() - 1; i++)
                    {
                        containMetaData = string.Format(StringTable.ReadText173(), containMetaData, ExpandPlaceholders(multivalues[i], metadataformats.customFormat, columnDefinition, string.Empty));
                    }
                    ExcelAccessStreamer.WriteCell(containMetaData.TrimStart(new char[] { ';' }));
                }
                else if (columnType == StringTable.ReadStringAt8998Len12() || columnType == StringTable.ReadColumnTypeKey10())
                {
                    ExcelAccessStreamer.WriteCell(ConvertUserDisplay(sVal, metadataformats.customFormat));
                }
                else if (columnType == StringTable.ReadColumnTypeKey11() || columnType == StringTable.ReadStringAt36344Len30())
                {
                    // User-type values are resolved against the site's user groups and the
                    // customFormat tokens; unresolved users fall back to the raw value.
                    ExcelAccessStreamer.WriteCell(LookupDirectoryPrincipal(metadataformats.customFormat, sVal));
                }
                else if (columnType == StringTable.ReadText130())
                {
                    // Unlike the lookup loops, this loop covers every element after splitting on
                    // ';'. Empty elements are skipped, and each user is resolved on its own.
                    string[] usermulti = sVal.Split(new char[] { ';' });
                    string Strtemp = string.Empty;
                    for (int i = 0; i <= usermulti.Count() - 1; i++)
                    {
                        if (!string.IsNullOrEmpty(usermulti[i]))
                        {
                            Strtemp = string.Format(StringTable.ReadText173(), Strtemp, LookupDirectoryPrincipal(metadataformats.customFormat, usermulti[i]));
                        }
                    }
                    ExcelAccessStreamer.WriteCell(Strtemp.TrimStart(new char[] { ';' }));
                }
                else if (columnType == StringTable.ReadText167() || columnType == StringTable.ReadText070() || columnType == StringTable.ReadText168())
                {
                    ExcelAccessStreamer.WriteCell(sVal);
                }
                else if (columnType == StringTable.ReadStringAt7474Len24() || columnType == StringTable.ReadText131())
                {
                    lc = columnDefinition.GetLookupFieldValues();
                    tempstr = sVal.Replace(StringTable.ReadText114(), StringTable.ReadText172()).TrimEnd(new char[] { ';' });
                    int count = 1;

                    foreach (string lookupvalue in lc)
                    {
                        if (lookupvalue.Equals(tempstr))
                        {
                            break;
                        }
                        count++;
                    }
                    ExcelAccessStreamer.WriteCell(ExpandPlaceholders(tempstr, metadataformats.customFormat, columnDefinition, count.ToString()));
                }
                else if (columnType == StringTable.ReadText132() || columnType == StringTable.ReadText133())
                {
                    string tokenValues = string.Empty;
                    // For the ReadText133 type each ';'-separated token, empty ones included, is
                    // resolved by ResolveFieldToken. A null or empty value is written as is. The
                    // ReadText132 type resolves the whole value at once.
                    if (columnType.Equals(StringTable.ReadText133()))
                    {
                        if (string.IsNullOrEmpty(sVal))
                        {
                            ExcelAccessStreamer.WriteCell(sVal);
                        }
                        else
                        {
                            string[] tokens = sVal.Split(new char[] { ';' });
                            for (int i = 0; i < tokens.Count(); i++)
                            {
                                tokenValues = string.Format(StringTable.ReadText173(), tokenValues, ResolveFieldToken(metadataformats.customFormat, tokens[i], columnDefinition));
                            }
                            ExcelAccessStreamer.WriteCell(tokenValues.TrimStart(new char[] { ';' }));
                        }
                    }
                    else
                    {
                        ExcelAccessStreamer.WriteCell(ResolveFieldToken(metadataformats.customFormat, sVal, columnDefinition));
                    }
                }
                else if (columnType == StringTable.ReadText169())
                {
                    ExcelAccessStreamer.WriteCell(sVal);
                }
                else if (columnType == StringTable.ReadStringAt5704Len22())
                {
                    ExcelAccessStreamer.WriteCell(ResolveFieldDisplay(sVal, metadataformats.customFormat));
                }
                else if (columnType == StringTable.ReadText134())
                {
                    ExcelAccessStreamer.WriteCell(ResolveProfileValue(sVal, metadataformats.customFormat));
                }
                else
                {
                    ExcelAccessStreamer.WriteCell(sVal);
                }
            }
            catch (Exception ex)
            {
                // The report entry is added only when the report text does not already contain
                // this column name anywhere, so one column is reported at most once.
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText174(), lastappendcolumn, Environment.NewLine);
                }
                // The raw value is still written after a failure, so the row still gets a cell for
                // this column.
                ExcelAccessStreamer.WriteCell(sVal);
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText175(), ex.Message);
            }
        }

        /// <summary>
        /// Converts a link-like value according to InputFormat. Two formats go through
        /// ResolveFileLink with its last flag false or true, a third rebuilds text from two
        /// space-separated parts, and any other format returns sVal unchanged. An error message or
        /// exception brings back sVal and a report entry.
        /// </summary>
        private string ResolveFieldDisplay(string sVal, string InputFormat)
        {
            string val = string.Empty;
            string retErrorMessage = string.Empty;
            try
            {
                if (InputFormat == StringTable.ReadText161())
                {
                    retErrorMessage = FieldValueResolver.GetValueReader().ResolveFileLink(sVal, ExportEnvironment, ref val, false);
                }
                else if (InputFormat == StringTable.ReadText162())
                {
                    retErrorMessage = FieldValueResolver.GetValueReader().ResolveFileLink(sVal, ExportEnvironment, ref val, true);
                }
                else if (InputFormat == StringTable.ReadText163())
                {
                    // The text is taken from one character past where the ReadText164 marker
                    // starts. When the marker is absent IndexOf gives -1, so the whole value is
                    // used.
                    string linkText = sVal.Substring(sVal.IndexOf(StringTable.ReadText164()) + 1);
                    if (!string.IsNullOrEmpty(linkText))
                    {
                        linkText = linkText.Replace(StringTable.ReadLinkFillerText(), "");
                        // The first two space-separated parts fill the ReadText165 format. With
                        // fewer than two parts the index throws, which the catch turns into a
                        // report entry and the raw value.
                        string[] parts = linkText.Split(new char[] { ' ' });
                        linkText = string.Format(StringTable.ReadText165(), parts[0], parts[1]);
                    }
                    val = linkText;
                }
                else
                {
                    val = sVal;
                }

                // A non-empty message from ResolveFileLink discards any resolved text and returns
                // the original value.
                if (!string.IsNullOrEmpty(retErrorMessage))
                {
                    val = sVal;
                    if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                    {
                        completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, retErrorMessage.TrimEnd(new char[] { '.' }), Environment.NewLine);
                    }
                }
            }
            catch (Exception exp)
            {
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, exp.Message, Environment.NewLine);
                }
                val = sVal;
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText166(), exp.Message);
            }
            return val;
        }

        /// <summary>
        /// Fills fieldFormat's tokens from sVal and from Counting. The ReadStringAt10534Len18 token
        /// becomes sVal, and the ReadText149 token becomes retErrorMessage. For example, with
        /// Counting "3" and no lookup call, a format holding both tokens gets sVal and "3" in their
        /// places. The ReadText149 token is left untouched when retErrorMessage equals ReadText150.
        /// </summary>
        private string ExpandPlaceholders(string sVal, string fieldFormat, ColumnDefinition columnDefinition, string Counting)
        {

            // retErrorMessage starts as the 1-based position from the caller and is only replaced
            // when GetLookupIdvalueDetails overwrites it through ref.
            string retErrorMessage = Counting;
            string reterrorString = string.Empty;

            try
            {
                // Only the ReadStringAt5944Len12 and ReadText129 column types query lookup-id
                // details; their returned text is treated as an error message.
                if (columnDefinition.GetItemColumnFieldType().Equals(StringTable.ReadStringAt5944Len12()) || columnDefinition.GetItemColumnFieldType().Equals(StringTable.ReadText129()))
                {
                    reterrorString = columnDefinition.GetLookupIdvalueDetails(sVal, ref retErrorMessage);
                }

                if (fieldFormat.Contains(StringTable.ReadStringAt10534Len18()))
                {
                    fieldFormat = fieldFormat.Replace(StringTable.ReadStringAt10534Len18(), sVal);
                }
                if (fieldFormat.Contains(StringTable.ReadText149()) && !retErrorMessage.Equals(StringTable.ReadText150()))
                {
                    fieldFormat = fieldFormat.Replace(StringTable.ReadText149(), retErrorMessage);
                }
                if (string.IsNullOrEmpty(fieldFormat) && !retErrorMessage.Equals(StringTable.ReadText150()))
                {
                    fieldFormat = fieldFormat.Replace(StringTable.ReadStringAt10534Len18(), string.Empty);
                    fieldFormat = fieldFormat.Replace(StringTable.ReadText149(), string.Empty);
                }

                // A non-empty error from GetLookupIdvalueDetails adds a report entry for the
                // column and makes the method return the raw sVal instead of the filled format.
                if (!string.IsNullOrEmpty(reterrorString))
                {
                    if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                    {
                        completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, reterrorString, Environment.NewLine);
                    }
                }

                if (!string.IsNullOrEmpty(reterrorString))
                {
                    fieldFormat = sVal;
                }


            }
            catch (Exception ex)
            {
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, ex.Message, Environment.NewLine);
                }
                fieldFormat = sVal;
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText151(), ex.Message);
            }
            return fieldFormat;
        }

        #region "Custom Format"

        /// <summary>
        /// Parses sVal with DateTime.TryParse under the current culture and reformats it with
        /// customOuput. Unparsable text is returned unchanged. A format string that ToString
        /// rejects throws inside the try, adds a report entry and also returns the original text.
        /// </summary>
        private string FormatDateTime(string customOuput, string sVal)
        {
            try
            {
                DateTime dtime = DateTime.Now;
                Boolean isparsed = DateTime.TryParse(sVal, out dtime);
                if (isparsed && !string.IsNullOrEmpty(dtime.ToString()))
                {
                    sVal = dtime.ToString(customOuput);
                }
            }
            catch (Exception ex)
            {
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, ex.Message, Environment.NewLine);
                }
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText148(), ex.Message);
            }

            return sVal;
        }

        /// <summary>
        /// Replaces user tokens in formatInputValue with data from the first user-group row that
        /// userFilter.Matches. Those tokens are ReadStringAt364Len8, ReadStringAt33078Len18,
        /// ReadText139 and ReadText140. The ReadText141 token is replaced with the principal name
        /// found in the domain directory. Every failure path returns the filtered raw value and
        /// adds at most one report entry for the column.
        /// </summary>
        private string LookupDirectoryPrincipal(string formatInputValue, string sVal)
        {
            // userFilter.Value is both the match input for the group query and the fallback result
            // when nothing can be resolved.
            UserGroupFilter userFilter = new UserGroupFilter();
            userFilter.Value = sVal;

            try
            {
                // When the marker is present, only the text after the first '#' is kept. If there
                // is no '#', IndexOf gives -1 and Substring(0) keeps the whole value.
                if (userFilter.Value.Contains(StringTable.ReadText114()))
                {
                    userFilter.Value = userFilter.Value.Substring(userFilter.Value.IndexOf('#') + 1);
                }
                IEnumerable<DataRow> getUserPolicy = CurrentFieldInfo.GetUserGroups().ToList<SiteUserGroup.UserGroupRow>().Cast<DataRow>().Where(userFilter.Matches);
                string getUserLoginnameDetails = string.Empty;
                string userLoginName = string.Empty;
                string userEmail = string.Empty;
                string userName = string.Empty;
                string ParseType = string.Empty;
                // With at least one matching row only the first is used. If formatInputValue is
                // null in this case, no tokens are replaced and null is returned.
                if (getUserPolicy.ToList().Count > 0)
                {
                    DataRow userRow = getUserPolicy.FirstOrDefault();
                    userEmail = userRow[StringTable.ReadStringAt1810Len4()].ToString();
                    userLoginName = userRow[StringTable.ReadStringAt33078Len18()].ToString();
                    userName = userRow[StringTable.ReadText138()].ToString();
                    ParseType = userRow[StringTable.ReadStringAt364Len8()].ToString();
                    if (formatInputValue != null)
                    {
                        if (formatInputValue.Contains(StringTable.ReadStringAt364Len8()))
                        {
                            formatInputValue = formatInputValue.Replace(StringTable.ReadStringAt364Len8(), ParseType);
                        }
                        if (formatInputValue.Contains(StringTable.ReadStringAt33078Len18()))
                        {
                            formatInputValue = formatInputValue.Replace(StringTable.ReadStringAt33078Len18(), StripSourcePrefix(userLoginName));
                        }
                        if (formatInputValue.Contains(StringTable.ReadText139()))
                        {
                            formatInputValue = formatInputValue.Replace(StringTable.ReadText139(), userEmail);
                        }
                        if (formatInputValue.Contains(StringTable.ReadText140()))
                        {
                            formatInputValue = formatInputValue.Replace(StringTable.ReadText140(), userName);
                        }

                        if (formatInputValue.Contains(StringTable.ReadText141()))
                        {
                            // The directory lookup runs only when the format asks for the
                            // ReadText141 token, because it loads settings and opens a domain
                            // connection.
                            ADSettings ad = ServiceLocator<ADSettings>.Load(PathValidator.GetSettingsPath() + StringTable.ReadText142());
                            if (ad != null)
                            {
                                // The domain part is the login name before the
                                // ReadLoginSeparatorText separator, with its source prefix
                                // stripped and upper-cased for comparison. A login name without
                                // the separator makes Substring throw, which ends in the catch
                                // block.
                                string stTemp = userLoginName.Substring(0, userLoginName.IndexOf(StringTable.ReadLoginSeparatorText()));
                                stTemp = StripSourcePrefix(stTemp).ToUpper();
                                // Domain names are compared case-insensitively by upper-casing
                                // both sides; every matching credential entry is collected.
                                List<ADCredentialsInformaitons> st = ad.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>().Where(r => r.DomainName.ToUpper().Equals(stTemp)).ToList();
                                if (st.Count > 0)
                                {
                                    // Credentials come from decrypting the first matching entry's
                                    // ProfileName, and the connection below also uses that first
                                    // entry's ServerName.
                                    NetworkCredential theNetworkCredential = (NetworkCredential)CredentialProvider.Decrypt(st[0].ProfileName);
                                    foreach (ADCredentialsInformaitons adsitecredentials in st)
                                    {
                                        // The loop ends after the first entry, so at most one
                                        // domain connection is opened. The using block disposes
                                        // the context even after the break.
                                        using (PrincipalContext context = new PrincipalContext(ContextType.Domain, st[0].ServerName, theNetworkCredential.UserName, theNetworkCredential.Password))
                                        {
                                            // If FindByIdentity finds nothing it returns null.
                                            // Reading UserPrincipalName then throws, and the catch
                                            // falls back to the raw value.
                                            Principal principalUser = Principal.FindByIdentity(context, userLoginName);
                                            getUserLoginnameDetails = formatInputValue.Replace(StringTable.ReadText141(), principalUser.UserPrincipalName);
                                            formatInputValue = getUserLoginnameDetails;
                                            break;
                                        }
                                    }
                                    // The fallback applies when the principal lookup produced no
                                    // text; any tokens already filled in are discarded.
                                    if (string.IsNullOrEmpty(getUserLoginnameDetails))
                                    {
                                        if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                                        {
                                            completeErrorReport.AppendFormat(StringTable.ReadText143(), errorCount, lastappendcolumn, seletedcontroltext, Environment.NewLine);
                                        }
                                        formatInputValue = userFilter.Value;
                                    }
                                }
                                else
                                {
                                    // No credential entry for the user's domain, and, in the
                                    // branch below, no settings file, both report ReadText143 and
                                    // fall back to the raw value.
                                    if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                                    {
                                        completeErrorReport.AppendFormat(StringTable.ReadText143(), errorCount, lastappendcolumn, seletedcontroltext, Environment.NewLine);
                                    }
                                    formatInputValue = userFilter.Value;
                                }
                            }
                            else
                            {
                                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                                {
                                    completeErrorReport.AppendFormat(StringTable.ReadText143(), errorCount, lastappendcolumn, seletedcontroltext, Environment.NewLine);
                                }
                                formatInputValue = userFilter.Value;
                            }
                        }
                    }
                }
                else
                {
                    // No matching user row. The report wording depends on GetUserGroupError. An
                    // empty error uses ReadText144, an error containing ReadText145 uses
                    // ReadText146, and any other error is quoted in the generic ReadText122 entry.
                    formatInputValue = userFilter.Value;
                    if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                    {
                        if (string.IsNullOrEmpty(CurrentFieldInfo.GetUserGroupError()))
                        {
                            completeErrorReport.AppendFormat(StringTable.ReadText144(), errorCount, lastappendcolumn, seletedcontroltext, Environment.NewLine);
                        }
                        else if (CurrentFieldInfo.GetUserGroupError().Contains(StringTable.ReadText145()))
                        {
                            completeErrorReport.AppendFormat(StringTable.ReadText146(), errorCount, lastappendcolumn, seletedcontroltext, Environment.NewLine);
                        }
                        else
                        {
                            completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, CurrentFieldInfo.GetUserGroupError(), Environment.NewLine);
                        }
                    }

                }

            }
            catch (Exception ex)
            {
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, ex.Message, Environment.NewLine);
                }
                formatInputValue = userFilter.Value;
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText147(), ex.Message);
            }
            return formatInputValue;
        }
        #endregion

        /// <summary>
        /// Maps Value to one of two fixed labels chosen by FormatInputValue. Values equal to
        /// ReadVersionLabel1 or ReadVersionLabel2 get the first label and anything else gets the
        /// second. A format not listed leaves Value unchanged.
        /// </summary>
        private string ConvertUserDisplay(string Value, string FormatInputValue)
        {
            try
            {
                if (FormatInputValue == StringTable.ReadText152())
                {
                    if (Value.Equals(StringTable.ReadVersionLabel1()) || Value.Equals(StringTable.ReadVersionLabel2()))
                    {
                        Value = StringTable.ReadVersionLabel1();
                    }
                    else
                    {
                        Value = StringTable.ReadVersionLabel3();
                    }
                }
                else if (FormatInputValue == StringTable.ReadStringAt8998Len12())
                {
                    if (Value.Equals(StringTable.ReadVersionLabel1()) || Value.Equals(StringTable.ReadVersionLabel2()))
                    {
                        Value = StringTable.ReadVersionLabel4();
                    }
                    else
                    {
                        Value = StringTable.ReadVersionLabel5();
                    }
                }
                else if (FormatInputValue == StringTable.ReadText153())
                {
                    if (Value.Equals(StringTable.ReadVersionLabel1()) || Value.Equals(StringTable.ReadVersionLabel2()))
                    {
                        Value = StringTable.ReadVersionLabel2();
                    }
                    else
                    {
                        Value = StringTable.ReadVersionLabel6();
                    }
                }
                else if (FormatInputValue == StringTable.ReadText154())
                {
                    if (Value.Equals(StringTable.ReadVersionLabel1()) || Value.Equals(StringTable.ReadVersionLabel2()))
                    {
                        Value = StringTable.ReadText156();
                    }
                    else
                    {
                        Value = StringTable.ReadText157();
                    }
                }
                else if (FormatInputValue == StringTable.ReadText155())
                {
                    if (Value.Equals(StringTable.ReadVersionLabel1()) || Value.Equals(StringTable.ReadVersionLabel2()))
                    {
                        Value = StringTable.ReadText158();
                    }
                    else
                    {
                        Value = StringTable.ReadText159();
                    }
                }
            }
            catch (Exception ex)
            {
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, ex.Message, Environment.NewLine);
                }
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText160(), ex.Message);

            }
            return Value;
        }

        /// <summary>
        /// First resolves Value through the value reader for the current item. If no error is
        /// returned, the ReadText136, ReadProfileKeyText and ReadStringAt10534Len18 formats replace
        /// it with the checked-out-to, editor or author text, leading ';' trimmed. Other formats
        /// keep the resolved value.
        /// </summary>
        private string ResolveProfileValue(string Value, string FormatInputValue)
        {
            string retErrorMessage = string.Empty;
            try
            {
                Value = FieldValueResolver.GetValueReader().ResolveUserValue(CurrentFieldInfo.GetCurrentItem(), FieldValueResolver, Value, ExportEnvironment, ref retErrorMessage);
                // On an error message the value returned by ResolveUserValue is kept, and the
                // message, trimmed of surrounding periods, goes into the report.
                if (string.IsNullOrEmpty(retErrorMessage))
                {
                    if (FormatInputValue == StringTable.ReadText136())
                    {
                        Value = FieldValueResolver.GetValueReader().GetCheckedOutTo().TrimStart(new char[] { ';' });
                    }
                    else if (FormatInputValue == StringTable.ReadProfileKeyText())
                    {
                        Value = FieldValueResolver.GetValueReader().GetEditor().TrimStart(new char[] { ';' });
                    }
                    else if (FormatInputValue == StringTable.ReadStringAt10534Len18())
                    {
                        Value = FieldValueResolver.GetValueReader().GetAuthor().TrimStart(new char[] { ';' });
                    }
                }
                else
                {
                    if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                    {
                        completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, retErrorMessage.Trim(new char[] { '.' }), Environment.NewLine);
                    }
                }
            }
            catch (Exception ex)
            {
                if (!completeErrorReport.ToString().Contains(lastappendcolumn))
                {
                    completeErrorReport.AppendFormat(StringTable.ReadText122(), errorCount, lastappendcolumn, seletedcontroltext, ex.Message, Environment.NewLine);
                }
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText137(), ex.Message);
            }
            return Value;
        }

        private sealed partial class UserGroupFilter
        {
            /// <summary>
            /// Value holds the user text being searched for; LookupDirectoryPrincipal sets it,
            /// strips it at '#', and returns it whenever resolution fails.
            /// </summary>
            public string Value;
        }
    }
}
