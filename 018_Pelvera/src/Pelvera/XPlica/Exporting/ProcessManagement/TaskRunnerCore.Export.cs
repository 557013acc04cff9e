/*
 * Collects per-column metadata values into _copylibraryMetadataTable and removes one custom
 * document property from Office files. FetchMetadata walks the cached source metadata columns and
 * skips taxonomy hidden fields and one status-dependent column. For each remaining column it takes
 * the value from the supplied properties table, from the list item properties, or leaves it null,
 * and reformats date values in the source list's culture. Per-column failures are gathered and
 * appended to _actionMetadataRemarks. RemoveProperties edits docx, xlsx and pptx streams in place
 * and rewinds them, and CopyStream copies one stream into another in fixed-size chunks.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

using DocumentFormat.OpenXml.Packaging;

using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;

using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using System.Security.AccessControl;
using Pelvera.XPlica.Exporting.ToolBase;
using Pelvera.SharePoint.Remoting.SharePoint;
using DocumentFormat.OpenXml.CustomProperties;

using RemotingConstants = Pelvera.SharePoint.Remoting.RemotingConstants;
using ExtendedList = RemoteSiteModel.SiteList;
using ExtendedColumn = RemoteSiteModel.RemoteListField;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Fills _copylibraryMetadataTable with one entry per processed source column, keyed by
        /// GetKey(), and stores the chosen value in each column's ColumnValue. A column whose value
        /// is version-dependent (see the condition below) is read from properties first; otherwise,
        /// or as a fallback, it is read from listItemProperties by internal name. Errors for one
        /// column are logged and collected without stopping the loop, and a failure outside the
        /// loop is logged and swallowed.
        /// </summary>
        private void FetchMetadata(ExtendedList list, Hashtable listItemProperties, Hashtable properties, bool isLatestVersion)
        {
            // Declared outside the loop and shared by every iteration, so it is reset to null
            // before each column's lookup.
            object value = null;
            string internalName = string.Empty;
            LibraryMetadataColumn column;
            // Collects "display name - message; " entries for every column that fails; the finally
            // block trims the trailing separator and publishes the text.
            StringBuilder sbErrors = new StringBuilder();
            // Invariant culture is only a placeholder; if building the source culture below
            // throws, the outer catch logs the error and no column is processed.
            CultureInfo sourceCls = CultureInfo.InvariantCulture;
            try
            {
                // Passing false turns off user overrides, so parsing and formatting follow the
                // culture's stock formats rather than local machine settings.
                sourceCls = new CultureInfo(_sourceList.GetCultureName(), false);
                foreach (ExtendedColumn columnName in _listCache.SourceLibraryMetadataColumns.Keys)
                {
                    try
                    {
                        // The same column object from the cache is mutated and then stored in
                        // _copylibraryMetadataTable, so both collections refer to it.
                        column = _listCache.SourceLibraryMetadataColumns[columnName];
                        internalName = column.InternalName;
                        bool isTaxonomyColumn = false;
                        // Linear, case-insensitive scan by key; a column that matches any taxonomy
                        // hidden field is skipped and gets no entry in the output table.
                        foreach (ExtendedColumn extendedColumn in _listCache.TaxHTFields)
                        {
                            if (string.Equals(extendedColumn.GetKey(), columnName.GetKey(),
                                StringComparison.InvariantCultureIgnoreCase))
                            {
                                isTaxonomyColumn = true;
                                break;
                            }
                        }
                        if (isTaxonomyColumn)
                        {
                            continue;
                        }
                        // This column is skipped only for the list passed in, when its status is
                        // 544; it uses an exact key comparison, unlike the case-insensitive checks
                        // elsewhere.
                        if (columnName.GetKey() == RemotingConstants.LISTITEM_TORMCANCLEWORKFLOW && list.GetStatus() == 544)
                        {
                            continue;
                        }
                        // URL columns have their current ColumnValue rewritten through the
                        // server's URL resolver; the duplicateColumn output is not used
                        // afterwards.
                        if (string.Equals(column.ColumnType, CommonConstants.CT_URL,
                            StringComparison.InvariantCultureIgnoreCase))
                        {
                            string duplicateColumn = string.Empty;
                            if (column.ColumnValue != null)
                            {
                                column.ColumnValue = _sourceList.Server.RequestManager.UrlResolver().ResolveUrl(_sourceList.Server.LibraryUtility(), _sourceList.Server.RequestManager,
                                    column.ColumnValue.ToString(), _sourceList, ref duplicateColumn);
                            }
                        }
                        // Reset so a value from the previous column cannot leak into a branch that
                        // never assigns one.
                        value = null;
                        // Because && binds tighter than ||, each key test pairs with its own
                        // status: Modified with 119 or 108, Created with 104 or 107, effective
                        // permission mode with 107. Any column with DoesVersionAffect set also
                        // takes this branch, whatever the status.
                        if (column.DoesVersionAffect || (string.Equals(columnName.GetKey(), RemotingConstants.LISTITEM_MODIFIED,
                            StringComparison.InvariantCultureIgnoreCase) && _sourceList.GetStatus() == 119 || (string.Equals(columnName.GetKey(), RemotingConstants.LISTITEM_MODIFIED,
                        StringComparison.InvariantCultureIgnoreCase) && _sourceList.GetStatus() == 108 || (string.Equals(columnName.GetKey(), RemotingConstants.LISTITEM_CREATED,
                        StringComparison.InvariantCultureIgnoreCase) && _sourceList.GetStatus() == 104 || (string.Equals(columnName.GetKey(), RemotingConstants.LISTITEM_CREATED,
                        StringComparison.InvariantCultureIgnoreCase) && _sourceList.GetStatus() == 107 || (string.Equals(columnName.GetKey(), RemotingConstants.LISTITEM_EFFECTIVE_PERMISSION_MODE,
                        StringComparison.InvariantCultureIgnoreCase) && _sourceList.GetStatus() == 107))))))
                        {
                            // A column qualifies when properties holds either its RPC-style
                            // internal name or its plain property name; otherwise the
                            // isLatestVersion fallback below decides.
                            if (properties != null && (properties.ContainsKey(RpcText.GetRpcInternalName(column.PropertyName))
                                || properties.ContainsKey(column.PropertyName)))
                            {
                                // Retention date is matched on PropertyName or InternalName, and
                                // its value is then read by the RPC form of InternalName.
                                if (column.PropertyName == RemotingConstants.LISTITEM_RETENTIONDATE || column.InternalName == RemotingConstants.LISTITEM_RETENTIONDATE)
                                {
                                    value = properties[RpcText.GetRpcInternalName(column.InternalName)];
                                }
                                else if (properties.ContainsKey(RpcText.GetRpcInternalName(column.PropertyName)))
                                {
                                    // The RPC-style key wins over the plain property name when
                                    // both are present.
                                    value = properties[RpcText.GetRpcInternalName(column.PropertyName)];
                                }
                                else
                                {
                                    value = properties[column.PropertyName];
                                }
                                // The raw value is stored first, so if the date conversion below
                                // throws, the finally block still records the unconverted value.
                                column.ColumnValue = value;
                                try
                                {
                                    if (value != null)
                                    {
                                        // Only date-time and managed-metadata time-zone columns
                                        // are reformatted; every other type keeps the raw value
                                        // from properties.
                                        if (column.ColumnType == CommonConstants.CT_DATETIME || column.ColumnType == CommonConstants.CT_MANAGED_METADATA_TIME_ZONE)
                                        {
                                            //Need to handle DateTime Conversion with Metadata Copy
                                            if (column.IsCustomColumn)
                                            {
                                                // Check if the format is coming from SharePoint Property as UK format -DD/MM/YYYY
                                                DateTime dateTime = DateTime.Now;
                                                // Custom columns try day-first formats, first with
                                                // time and then date only, parsed in the source
                                                // culture and assumed to be local time. If neither
                                                // matches, a month-first pattern with time and
                                                // finally a general culture parse are tried; if
                                                // nothing parses, ColumnValue keeps the raw value.
                                                if (DateTime.TryParseExact(column.ColumnValue.ToString(), @"dd/MM/yyyy HH:mm:ss",
                                                    sourceCls, DateTimeStyles.AssumeLocal, out dateTime) ||
                                                    DateTime.TryParseExact(column.ColumnValue.ToString(), @"dd/MM/yyyy", sourceCls,
                                                    DateTimeStyles.AssumeLocal, out dateTime))
                                                {
                                                    // In SharePoint Property, created date time already converted to local time,
                                                    // Asume Local
                                                    // Convert to Iso and assume utc, so we can use Added Minutes property appropriately
                                                    string dateTimeNewString = dateTime.ToUniversalTime().ToString(
                                                        sourceCls.DateTimeFormat);

                                                    // The UTC text is parsed back as local and then
                                                    // shifted by the list's offset in minutes. Example:
                                                    // on a machine at UTC+2, 14:00 becomes 12:00 after
                                                    // ToUniversalTime, and an offset of 60 yields 13:00.
                                                    if (DateTime.TryParse(dateTimeNewString, sourceCls,
                                                        DateTimeStyles.AssumeLocal, out dateTime))
                                                    {
                                                        column.ColumnValue =
                                                            dateTime.AddMinutes(
                                                                _sourceList.GetTimeZoneOffset()
                                                            ).ToString(sourceCls.DateTimeFormat);
                                                    }
                                                    else
                                                    {
                                                        // If the round trip fails, the UTC text is kept
                                                        // without the offset applied.
                                                        column.ColumnValue = dateTimeNewString;
                                                    }
                                                }
                                                else if (DateTime.TryParseExact(column.ColumnValue.ToString(), "MM/dd/yyyy HH:mm:ss", sourceCls,
                                                    DateTimeStyles.AssumeLocal, out dateTime))
                                                {
                                                    // Month-first values skip the UTC conversion; only
                                                    // the list's minute offset is added before
                                                    // formatting in the source culture.
                                                    column.ColumnValue = dateTime.AddMinutes(
                                                                    _sourceList.GetTimeZoneOffset()).ToString(sourceCls.DateTimeFormat);
                                                }
                                                else if (DateTime.TryParse(column.ColumnValue.ToString(), sourceCls,
                                                    DateTimeStyles.None, out dateTime))
                                                {
                                                    // Fallback parse with no style flags: the value is
                                                    // only reformatted, with no UTC shift and no offset.
                                                    column.ColumnValue =
                                                        dateTime.ToString(sourceCls.DateTimeFormat);
                                                }
                                            }
                                            else
                                            {
                                                // If handled through Internal Name, its a Time Zone or Time Column:
                                                // Its already in local time
                                                DateTime dateTimeUTC = DateTime.Now;
                                                // Non-custom date columns are parsed and reformatted
                                                // in the source culture with no time shift; on a
                                                // failed parse the raw value stays.
                                                if (DateTime.TryParse(column.ColumnValue.ToString(), sourceCls,
                                                DateTimeStyles.None, out dateTimeUTC))
                                                {
                                                    column.ColumnValue = dateTimeUTC.ToString(sourceCls.DateTimeFormat);
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Conversion errors go both to the remarks builder and to the
                                    // error log, with internal name and custom flag for diagnosis.
                                    sbErrors.AppendFormat("{0} - {1}; ",
                                                columnName.GetDisplayName(), ex.Message);

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        CommonConstants.ERROR_LOG_CATEGORY, "TaskRunnerCore.FetchMetadata({1}:{0}:{2}) Exception occured : {3}",
                                        columnName.GetDisplayName(), internalName, column.IsCustomColumn, ex.Message);
                                }
                                finally
                                {
                                    // Runs whether or not the conversion succeeded, so the column
                                    // is always recorded once it reached this branch.
                                    _copylibraryMetadataTable[columnName.GetKey()] = column;
                                }
                            }
                            else if (isLatestVersion)
                            {
                                // Only the latest version falls back to list item properties; for
                                // other versions the column is recorded with a null value in the
                                // else branch below.
                                try
                                {
                                    if (listItemProperties != null)
                                    {
                                        // When listItemProperties is null, value stays null from
                                        // the earlier reset and null is stored in the finally
                                        // block.
                                        value = listItemProperties[internalName];
                                        //Hack to get the Modified On value from the max version 
                                        if (_sourceList.GetStatus() == 108 && columnName.GetKey() == RemotingConstants.LISTITEM_MODIFIED)
                                        {
                                            // For status 108 on a server whose version enum casts
                                            // below 2, Modified is read from the content-modified
                                            // key instead of the plain modified key.
                                            if ((int)_sourceList.Server.GetServerInfo().GetVersion() < 2)
                                            {
                                                value = listItemProperties[RemotingConstants.LISTITEM_CONTENT_MODIFIED];
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    sbErrors.AppendFormat("{0} - {1}; ",
                                                columnName.GetDisplayName(), ex.Message);

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        CommonConstants.ERROR_LOG_CATEGORY, "TaskRunnerCore.FetchMetadata({1}:{0}:{2}) Exception occured : {3}",
                                        columnName.GetDisplayName(), internalName, column.IsCustomColumn, ex.Message);
                                }
                                finally
                                {
                                    // Assigned in finally so that a lookup exception still stores
                                    // the column, with whatever value was reached before the
                                    // throw.
                                    column.ColumnValue = value;
                                    _copylibraryMetadataTable[columnName.GetKey()] = column;
                                }
                            }
                            else
                            {
                                // Neither properties nor the latest-version fallback applied, so
                                // the column is recorded with a null value.
                                column.ColumnValue = value;
                                _copylibraryMetadataTable[columnName.GetKey()] = column;
                            }
                        }
                        else
                        {
                            // Columns whose value does not depend on version are always read from
                            // the list item properties by internal name.
                            try
                            {
                                if (listItemProperties != null)
                                {
                                    // Applies only when the column's own list has status 880, the
                                    // internal name matches case-insensitively, and a value is
                                    // present.
                                    if (columnName.GetList().GetStatus() == 880 && string.Equals(internalName, RemotingConstants.LISTFILE_TORMFDATE, StringComparison.InvariantCultureIgnoreCase) && listItemProperties[internalName] != null)
                                    {
                                        // double.Parse uses the current thread culture; if it
                                        // throws, value stays null and null is stored in the
                                        // finally block.
                                        double fileSizeWithVersionCount = double.Parse(listItemProperties[internalName].ToString());
                                        if (listItemProperties[RemotingConstants.LISTFILE_TORMDIRNAME] != null)
                                        {
                                            //Versioning count will be appended to the end of FileSize value at the rate of 10 times the versioncount
                                            double versionCount = double.Parse(listItemProperties[RemotingConstants.LISTFILE_TORMDIRNAME].ToString()) * 10;
                                            // Example: a raw value of 1030 with a stored count of
                                            // 3 gives 1030 - 30 = 1000.
                                            value = fileSizeWithVersionCount - versionCount;
                                        }
                                        else
                                        {
                                            // Without the count key the raw value is used
                                            // unchanged, with no subtraction.
                                            value = listItemProperties[internalName];
                                        }
                                    }
                                    else
                                    {
                                        value = listItemProperties[internalName];
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                sbErrors.AppendFormat("{0} - {1}; ",
                                            columnName.GetDisplayName(), ex.Message);

                                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    CommonConstants.ERROR_LOG_CATEGORY, "TaskRunnerCore.FetchMetadata({1}:{0}:{2}) Exception occured : {3}",
                                    columnName.GetDisplayName(), internalName, column.IsCustomColumn, ex.Message);
                            }
                            finally
                            {
                                // As in the other branches, the column is stored even when reading
                                // threw, with value possibly null.
                                column.ColumnValue = value;
                                _copylibraryMetadataTable[columnName.GetKey()] = column;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Catches failures before any finally block ran, such as a cache lookup or
                        // URL resolution error; such a column may be missing from the output table
                        // and is not added to the remarks.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            CommonConstants.ERROR_LOG_CATEGORY, "TaskRunnerCore.FetchMetadata() Exception occured : {0}; Faliled Column : {1}",
                            ex.Message, columnName.ConnectText());
                    }
                }
            }
            catch (Exception ex)
            {
                // Reached mainly when the source culture cannot be built; the remaining columns
                // are not processed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    CommonConstants.ERROR_LOG_CATEGORY, "TaskRunnerCore.FetchMetadata() Exception occured : {0}", ex.Message);
            }
            finally
            {
                // Runs even after an outer failure, so errors collected up to that point are still
                // published.
                if (sbErrors.Length > 0)
                {
                    // omit last comma and space
                    sbErrors.Remove(sbErrors.Length - 2, 2);
                    // Merges this run's errors into the existing remarks through
                    // AppendActionString rather than replacing them.
                    _actionMetadataRemarks = AppendActionString(sbErrors.ToString(), _actionMetadataRemarks);
                }
            }
        }

        /// <summary>
        /// Removes the XPlica properties for all the office files
        /// </summary>
        /// <param name="oStream">Office file Stream</param>
        /// <param name="fileName">File Name of the Office File Stream</param>
        /// <returns>The updated Stream with XPlica Properties Removed</returns>
        private Stream RemoveProperties(Stream oStream, string fileName)
        {
            try
            {
                // When the destination web does not ask for removal, the stream is returned
                // untouched, with its position wherever the caller left it.
                if (_destinationWeb.ShouldRemoveProperties())
                {
                    // docx and pptx are matched with the default case-sensitive EndsWith, while
                    // xlsx ignores case; any other extension falls through and is returned
                    // unchanged.
                    if (fileName.EndsWith(RemotingConstants.DOCX_EXTENSION))
                    {
                        // The document is opened for editing, so changes are written back into
                        // oStream when it is disposed at the end of the using block.
                        using (WordprocessingDocument wordDoc = WordprocessingDocument.Open(oStream, true))
                        {
                            CustomFilePropertiesPart cp = wordDoc.CustomFilePropertiesPart;
                            if (cp == null)
                            {
                                // A file without a custom properties part gains an empty one, so
                                // the saved package differs from the input even though nothing was
                                // removed.
                                cp = wordDoc.AddCustomFilePropertiesPart();
                                cp.Properties = new DocumentFormat.OpenXml.CustomProperties.Properties();
                            }
                            else
                            {
                                foreach (var child in cp.Properties.ChildElements)
                                {
                                    // Properties are matched on their "name" attribute, ignoring
                                    // case.
                                    if (string.Equals(child.GetAttribute("name", "").Value, XPlicaActions.PROPERTY_ORIGNALFILENAME,
                                        StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        cp.Properties.RemoveChild(child);
                                    }
                                }
                            }
                        }
                        // Saving on dispose leaves the position elsewhere, so the stream is
                        // rewound for the caller to read it from the start.
                        oStream.Position = 0;
                        return oStream;
                    }
                    else if (fileName.EndsWith(RemotingConstants.BR_XLSX, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Same steps as the docx branch, applied to a spreadsheet package.
                        using (SpreadsheetDocument wordDoc = SpreadsheetDocument.Open(oStream, true))
                        {
                            CustomFilePropertiesPart cp = wordDoc.CustomFilePropertiesPart;
                            if (cp == null)
                            {
                                cp = wordDoc.AddCustomFilePropertiesPart();
                                cp.Properties = new DocumentFormat.OpenXml.CustomProperties.Properties();
                            }
                            else
                            {
                                foreach (var child in cp.Properties.ChildElements)
                                {
                                    if (string.Equals(child.GetAttribute("name", "").Value, XPlicaActions.PROPERTY_ORIGNALFILENAME,
                                        StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        cp.Properties.RemoveChild(child);
                                    }
                                }
                            }
                        }
                        oStream.Position = 0;
                        return oStream;
                    }
                    else if (fileName.EndsWith(RemotingConstants.PPTX_EXTENSION))
                    {
                        // Same steps again, for a presentation package.
                        using (PresentationDocument wordDoc = PresentationDocument.Open(oStream, true))
                        {
                            CustomFilePropertiesPart cp = wordDoc.CustomFilePropertiesPart;
                            if (cp == null)
                            {
                                cp = wordDoc.AddCustomFilePropertiesPart();
                                cp.Properties = new DocumentFormat.OpenXml.CustomProperties.Properties();
                            }
                            else
                            {
                                foreach (var child in cp.Properties.ChildElements)
                                {
                                    if (string.Equals(child.GetAttribute("name", "").Value, XPlicaActions.PROPERTY_ORIGNALFILENAME,
                                        StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        cp.Properties.RemoveChild(child);
                                    }
                                }
                            }
                        }
                        oStream.Position = 0;
                        return oStream;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any error, such as a stream that is not a valid package, is logged and the
                // stream is returned with no rewind.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    Pelvera.XPlica.Exporting.CommonConstants.ERROR_LOG_CATEGORY, "TaskRunnerCore.RemoveProperties() ; {0}", ex.Message);
            }
            // Reached for non-Office names, when removal is turned off, or after an error.
            return oStream;
        }

        /// <summary>
        /// Copies from each stream's current position until Read returns 0, writing only the bytes
        /// actually read each time. Neither stream is flushed, rewound or closed here.
        /// </summary>
        private void CopyStream(Stream readStream, Stream writeStream)
        {
            int length = 4098;
            Byte[] buffer = new Byte[length];
            int bytesRead = readStream.Read(buffer, 0, length);
            // write the required bytes
            while (bytesRead > 0)
            {
                // Writing bytesRead rather than the full buffer keeps a short final read from
                // adding stale bytes.
                writeStream.Write(buffer, 0, bytesRead);
                bytesRead = readStream.Read(buffer, 0, length);
            }
        }
    }

}
