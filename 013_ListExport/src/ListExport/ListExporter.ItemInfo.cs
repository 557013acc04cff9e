/*
 * Copies list, folder and document details from a remote site into the exporter's shared fields,
 * and exports one document together with its selected versions. The load methods fill instance
 * fields such as names, dates, users, ids and URLs, which later row and metadata writers read, so
 * for a given object they must run before those writers. ExportItem checks a document with
 * ShouldExportItem and picks a storage writer. It then walks the chosen older versions and the
 * current version, writing files, metadata records and log rows, and its outer finally always
 * advances progress and logs the document row. WriteMetadataFile pulls a version table out of an
 * item property, emits one record per version row and saves the table as XML, using ParseDateValue
 * for its dates. GetDateRange turns a named range into start and end dates around today.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using Diagnostics;
using ExportHostModel;
using ExportSettingsModel;
using Pelvera.SPListX.Exporting.Model;
using ExportVersionType = Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, IExportCallbacks
    {
        #region methods

        /// <summary>
        /// Maps a named range to dates computed from DateTime.Today, with weeks starting on Sunday.
        /// Both outputs start as DateTime.MinValue, and any output a branch does not set keeps that
        /// value. An unlisted range therefore returns MinValue for both, and ChangedOnToday and
        /// ChangedOnYesterday set only the end date. An exception inside a branch is logged, and
        /// whatever that branch assigned before it is returned.
        /// </summary>
        private void GetDateRange(DateRangeEnum dateRange, out DateTime startDate, out DateTime endDate)
        {
            // MinValue is the "not set" result seen by callers for any output a branch leaves
            // alone.
            DateTime sdt = DateTime.MinValue;
            DateTime edt = DateTime.MinValue;
            if (dateRange == DateRangeEnum.WithinThisWeek)
            {
                // This week runs from the latest Sunday up to today. On a Wednesday the switch
                // below subtracts 3 days, giving Sunday to Wednesday. On a Sunday the start and
                // end are the same day.
                edt = DateTime.Today.Date;
                var day = edt.DayOfWeek;

                try
                {
                    // Each case subtracts the number of days since Sunday, which equals the
                    // DayOfWeek value from Sunday = 0 to Saturday = 6.
                    switch (day)
                    {
                        case DayOfWeek.Sunday:
                            sdt = edt;
                            break;
                        case DayOfWeek.Monday:
                            sdt = edt.AddDays(-1);
                            break;
                        case DayOfWeek.Tuesday:
                            sdt = edt.AddDays(-2);
                            break;
                        case DayOfWeek.Wednesday:
                            sdt = edt.AddDays(-3);
                            break;
                        case DayOfWeek.Thursday:
                            sdt = edt.AddDays(-4);
                            break;
                        case DayOfWeek.Friday:
                            sdt = edt.AddDays(-5);
                            break;
                        case DayOfWeek.Saturday:
                            sdt = edt.AddDays(-6);
                            break;
                        default:
                            // This branch only logs and leaves the start at MinValue.
                            LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadThisWeekErrorText(), StringTable.ReadUnknownDayText());
                            break;
                    }
                }
                catch (Exception switchExceptionEvent)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadThisWeekErrorText(), switchExceptionEvent.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    // The first day of the month is today minus (Day - 1). On the 17th, 16 days
                    // are subtracted, giving the 1st; on the 1st nothing is subtracted.
                    edt = DateTime.Today.Date;
                    sdt = edt.AddDays(-(edt.Day - 1));
                }
                catch (Exception calculateThisMonthDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadThisMonthErrorText(), calculateThisMonthDateRangeException.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinLastWeek)
            {
                // Last week is the full Sunday-to-Saturday week before the current one. The switch
                // finds that week's Saturday as the end, and the start is taken six days earlier.
                var dt = DateTime.Today.Date;
                var day = dt.DayOfWeek;

                try
                {
                    // Each offset is one more than the days since Sunday. On a Wednesday the end
                    // is today minus 4, the previous Saturday. On a Saturday it is today minus 7,
                    // so the current Saturday is not included.
                    switch (day)
                    {
                        case DayOfWeek.Sunday:
                            edt = dt.AddDays(-1);
                            break;
                        case DayOfWeek.Monday:
                            edt = dt.AddDays(-2);
                            break;
                        case DayOfWeek.Tuesday:
                            edt = dt.AddDays(-3);
                            break;
                        case DayOfWeek.Wednesday:
                            edt = dt.AddDays(-4);
                            break;
                        case DayOfWeek.Thursday:
                            edt = dt.AddDays(-5);
                            break;
                        case DayOfWeek.Friday:
                            edt = dt.AddDays(-6);
                            break;
                        case DayOfWeek.Saturday:
                            edt = dt.AddDays(-7);
                            break;
                    }

                    // Six days before that Saturday is the Sunday that opens the same week, which
                    // gives a seven-day inclusive range.
                    sdt = edt.AddDays(-6);
                }
                catch (Exception calculateLastWeekDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadLastWeekErrorText(), calculateLastWeekDateRangeException.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    // Subtracting today's Day lands on the last day of the previous month, and the
                    // first-of-month step then finds that month's start. On the 5th, going back 5
                    // days gives the previous month's last day; if that is the 30th, going back 29
                    // more days gives its 1st.
                    var dt = DateTime.Today.Date;
                    edt = dt.AddDays(-dt.Day);
                    sdt = edt.AddDays(-(edt.Day - 1));
                }
                catch (Exception calculatePreviousMonthDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadLastMonthErrorText(), calculatePreviousMonthDateRangeException.Message);
                }
            }
            else if (dateRange == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // A single-day range sets only the end date; the start stays MinValue.
                    edt = DateTime.Today.Date;
                }
                catch (Exception calculateTodayDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadTodayErrorText(), calculateTodayDateRangeException.Message);
                }
            }
            else if (dateRange == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    // Yesterday is likewise returned as the end date only.
                    edt = DateTime.Today.Date.AddDays(-1);
                }
                catch (Exception calculateYesterdayDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadStringAt39482Len26(), calculateYesterdayDateRangeException.Message);
                }
            }
            else if (dateRange == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    // A rolling seven days that includes today: the start is today minus 6.
                    edt = DateTime.Today.Date;
                    sdt = edt.AddDays(-6);
                }
                catch (Exception calculatePast7DaysDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadStringAt27958Len22(), calculatePast7DaysDateRangeException.Message);
                }
            }
            else if (dateRange == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    // A rolling fourteen days that includes today: the start is today minus 13.
                    edt = DateTime.Today.Date;
                    sdt = edt.AddDays(-13);
                }
                catch (Exception calculatePast14DaysDateRangeException)
                {
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadStringAt38094Len22(), calculatePast14DaysDateRangeException.Message);
                }
            }

            // Out parameters must be assigned on every path, so they are set once here, including
            // after a branch has caught an exception.
            startDate = sdt;
            endDate = edt;
        }

        /// <summary>
        /// Loads list-level identity into the shared fields for when the exported object is the
        /// list itself. Only listId and webId are cleared first, so a null context leaves them
        /// empty while the other fields keep values from an earlier load. The item reference and
        /// item relative URL are blanked, so list rows carry no item details.
        /// </summary>
        private void LoadItemInfo(RemoteSiteModel.ExportContext value)
        {
            listId = String.Empty;
            webId = String.Empty;
            try
            {
                if (value != null)
                {
                    listId = value.GetId().ToString();
                    webId = value.GetWebId().ToString();
                    // locationUrl and folderPath both take the root folder's relative URL, so list
                    // rows point at the list root.
                    locationUrl = value.GetRootFolder().RelativeUrl;
                    listTitle = value.GetTitle();
                    folderPath = value.GetRootFolder().RelativeUrl;
                    itemReference = "";
                    itemRelativeUrl = "";
                }
            }
            catch (Exception exception)
            {
                // A failing getter is only logged. Fields assigned before it keep their new
                // values, and the rest keep their old ones.
                LogProvider.Instance().WriteToLog(StringTable.ReadText1492(), StringTable.ReadText1502(), exception.Message);
            }
        }

        /// <summary>
        /// Fills the shared file fields from a document record. Each field reset here becomes empty
        /// or the current time, and a record without stream content keeps those defaults. fileName,
        /// fileBaseName, fileSize, listTitle and the location and reference fields are not reset,
        /// so in that case they keep the previous document's values. A null record throws inside
        /// the try and is only logged.
        /// </summary>
        private void LoadFileInfo(DocumentRecord value)
        {
            fileExtension = "";
            createdDate = DateTime.Now;
            modifiedDate = DateTime.Now;
            itemUrl = String.Empty;
            itemAbsoluteUrl = String.Empty;
            createdBy = String.Empty;
            listId = String.Empty;
            webId = String.Empty;
            modifiedBy = String.Empty;

            try
            {
                if (value.HasStreamContent())
                {
                    createdDate = value.GetCreatedDate();
                    modifiedDate = value.GetModifiedDate();
                    fileName = value.GetName();
                    // The name is split at the last dot, so a name with several dots keeps them in
                    // the base: "report.v2.docx" gives the extension "docx" and the base
                    // "report.v2". With no dot both assignments are skipped, so the extension
                    // stays empty and fileBaseName keeps the previous call's value.
                    int index = fileName.LastIndexOf('.');

                    if (index > -1)
                    {
                        fileExtension = fileName.Substring(index + 1, fileName.Length - (index + 1));
                        fileBaseName = fileName.Remove(index);
                    }

                    createdBy = value.GetCreatedBy();
                    modifiedBy = value.GetModifiedBy();
                    fileSize = value.GetSize();
                    // The list title and ids come from the record's context, so they describe the
                    // list that holds the file.
                    listTitle = value.GetContext().GetTitle();
                    listId = value.GetContext().GetId().ToString();
                    webId = value.GetContext().GetWebId().ToString();
                    itemReference = value.GetIdentifier();
                    locationUrl = value.GetFolder().RelativeUrl;
                    itemUrl = value.GetUrl();
                    itemAbsoluteUrl = value.GetAbsoluteUrl();
                }
            }
            catch (Exception exception)
            {
                LogProvider.Instance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1482(), exception.Message);
            }
        }

        /// <summary>
        /// Loads the same file fields as LoadFileInfo, but for an ExportItem, taking the name from
        /// ReadDisplayText. Here fileBaseName is reset to empty and never set. listId and webId are
        /// not reset, so they keep earlier values when the item has no stream content.
        /// </summary>
        private void LoadDocumentInfo(ExportItem value)
        {
            fileExtension = "";
            createdDate = DateTime.Now;
            modifiedDate = DateTime.Now;
            itemUrl = String.Empty;
            itemAbsoluteUrl = String.Empty;
            createdBy = String.Empty;
            fileBaseName = string.Empty;
            modifiedBy = String.Empty;

            try
            {
                if (value.HasStreamContent())
                {
                    createdDate = value.GetCreatedDate();
                    modifiedDate = value.GetModifiedDate();
                    fileName = ReadDisplayText(value);
                    // The extension is the text after the last dot. When the name has no dot,
                    // LastIndexOf returns -1, so the start becomes 0 and the length the whole
                    // name. In that case the full name is stored as the extension: "README" yields
                    // "README".
                    fileExtension = fileName.Substring(fileName.LastIndexOf('.') + 1, fileName.Length - (fileName.LastIndexOf('.') + 1));
                    createdBy = value.GetCreatedBy();
                    modifiedBy = value.GetModifiedBy();
                    listTitle = value.GetContext().GetTitle();
                    listId = value.GetContext().GetId().ToString();
                    webId = value.GetContext().GetWebId().ToString();
                    itemReference = value.GetIdentifier();
                    locationUrl = value.GetFolder().RelativeUrl;
                    itemUrl = value.GetUrl();
                    itemAbsoluteUrl = value.GetAbsoluteUrl();
                }
            }
            catch (Exception exception)
            {
                LogProvider.Instance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1472(), exception.Message);
            }
        }

        /// <summary>
        /// Counts path levels as the number of '/' characters, which is the number of split parts
        /// minus one. "/F1/F2" splits into "", "F1" and "F2", giving 2, and a trailing slash adds
        /// one more. A path with no slash, including an empty one, gives 0; only null returns the
        /// starting value of 1.
        /// </summary>
        private int CountPathSegments(string value)
        {
            int treeLevel = 1;
            if (value != null)
            {
                var treeLevelCollection = value.Split('/');
                treeLevel = treeLevelCollection.Length - 1;
            }
            return treeLevel;
        }
        
        /// <summary>
        /// Loads the folder fields for one folder item and computes its depth. Folder dates, users
        /// and name are reset first, so a getter that fails leaves the current time or empty
        /// strings in the fields after it. folderPath holds two values in turn: first the path
        /// below the list, used only for treeLevel, then the parent path that later writers read.
        /// </summary>
        private void LoadFolderInfo(RemoteSiteModel.ExportItemInfo value)
        {
            fileExtension = String.Empty;
            folderCreatedDate = DateTime.Now;
            folderModifiedDate = DateTime.Now;
            folderCreatedBy = string.Empty;
            folderName = String.Empty;
            folderModifiedBy = String.Empty;

            try
            {
                folderName = value.GetName();
                folderCreatedDate = value.GetCreatedDate();
                folderModifiedDate = value.GetModifiedDate();
                folderCreatedBy = value.GetCreatedBy();
                folderModifiedBy = value.GetModifiedBy();
                // Strips the list's server-relative URL from the front of the folder's own. With
                // the list at "/sites/a/Docs" and the folder at "/sites/a/Docs/F1/F2", this leaves
                // "/F1/F2" and treeLevel becomes 2. If the folder URL is shorter than the list
                // URL, Remove throws ArgumentOutOfRangeException; the catch logs it, and the
                // fields after this line keep earlier values.
                folderPath = value.GetServerRelativeUrl().Remove(0, value.GetContext().GetServerRelativeUrl().Length);
                itemRelativeUrl = value.RelativeUrl;
                itemReference = value.GetFolder().RelativeUrl;
                listTitle = value.GetContext().GetTitle();
                locationUrl = value.GetContext().GetWebUrl();
                // treeLevel has to be computed here, before the next line replaces folderPath with
                // the parent path.
                treeLevel = CountPathSegments(folderPath);
                folderPath = value.GetParentPath();
                folderUrl = value.GetUrl();
                folderAbsoluteUrl = value.GetAbsoluteUrl();
            }
            catch (Exception exception)
            {
                LogProvider.Instance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1462(), exception.Message);
            }
        }

        /// <summary>
        /// Exports per-version metadata for one item. An XML version table is cut out of a text
        /// property, and each row becomes a key-to-value map that is passed to FillExportRecord.
        /// The table is then saved as its own XML file, whose name is built from folderName, so
        /// LoadFolderInfo must already have run for this item. Any failure, such as a missing row
        /// attribute or element, ends the whole method through the outer catch and is logged.
        /// </summary>
        private void WriteMetadataFile(RemoteSiteModel.ExportItemInfo exportItemInfo, Guid fileFieldMappingCollectionId, string directoryPath)
        {
            try
            {
                var columnValues = new Dictionary<string, string>();
                // The named property is read as text. Parsing happens only when that text contains
                // the start marker, so an item without it produces no records and no file.
                string propertiesCollection = exportItemInfo.GetProperties()[StringTable.ReadText1342()].ToString();
                if (propertiesCollection.Contains(StringTable.ReadText1352()))
                {
                    // Text before the marker is dropped and two tokens are removed. When the end
                    // marker appears, the text is cut to end 21 characters after the start of its
                    // last occurrence, and what remains is handed to LoadXml.
                    string MemberInfoSecondaryExpressWitness = propertiesCollection.Substring(propertiesCollection
                        .IndexOf(StringTable.ReadText1352()));
                    MemberInfoSecondaryExpressWitness = MemberInfoSecondaryExpressWitness.Replace(StringTable.ReadText1362(), "");
                    MemberInfoSecondaryExpressWitness = MemberInfoSecondaryExpressWitness.Replace(StringTable.ReadText1372(), "");
                    if (MemberInfoSecondaryExpressWitness.Contains(StringTable.ReadText1382()))
                    {
                        MemberInfoSecondaryExpressWitness = MemberInfoSecondaryExpressWitness.Substring(0,
                            MemberInfoSecondaryExpressWitness.LastIndexOf(StringTable.ReadText1382())+21);
                    }
                    var versionInfo = new XmlDocument();
                    // With XmlResolver set to null, loading does not fetch any external DTD or
                    // entity the text refers to.
                    versionInfo.XmlResolver = null;
                    versionInfo.LoadXml(MemberInfoSecondaryExpressWitness);
                    XmlElement versionInfoRoot = versionInfo.DocumentElement;
                    // The rows are the children of the root's second child node, index 1. With
                    // fewer than two children, Item(1) returns null, and reading its ChildNodes
                    // throws into the outer catch.
                    XmlNodeList xmlNodeListSetRow = versionInfoRoot.ChildNodes.Item(1).ChildNodes;
                    // In per-file mode the shared metadata writer is closed and cleared before the
                    // rows, so they do not append to a writer left open by an earlier item.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
                    {
                        metadataWriter.Close();
                        metadataWriter = null;
                    }
                    foreach (XmlElement fileVersion in xmlNodeListSetRow)
                    {
                        // The locator attribute is split on backslashes, and its first and third
                        // parts are joined again without the second: "A\B\C" becomes "A\C". Fewer
                        // than three parts throws IndexOutOfRangeException, which ends the method.
                        string[] locator = fileVersion.Attributes[StringTable.ReadText1392()].Value.ToString().Split(new char[] { '\\' });
                        string versionFileRef = locator[0] + '\\' + locator[2];
                        // The fixed keys are added with Add, which throws on a repeated key. This
                        // works because columnValues is cleared after each row, so every row
                        // starts with an empty map.
                        columnValues.Add(StringTable.ReadText0272(), fileVersion.Attributes[StringTable.ReadText1402()].Value);
                        columnValues.Add(StringTable.ReadStringAt7816Len20(), versionFileRef);
                        // The date attribute goes through ParseDateValue and is stored as the
                        // parameterless DateTime.ToString() text, which follows the current
                        // culture.
                        columnValues.Add(StringTable.ReadDateAttributeText(), ParseDateValue(fileVersion.Attributes[StringTable.ReadDateAttributeText()].Value, exportItemInfo).ToString());
                        columnValues.Add(StringTable.ReadText1412(), fileVersion.GetElementsByTagName(StringTable.ReadText1412()).Item(0).InnerText);
                        // Field values are the child elements of the first element with this tag.
                        // Each child carries an attribute whose value must parse as a Guid;
                        // otherwise the Guid constructor throws FormatException.
                        XmlNodeList nodeList = fileVersion.GetElementsByTagName(StringTable.ReadText1422());
                        XmlNode nodeListItem = nodeList.Item(0);
                        foreach (XmlElement nodeListElementItem in nodeListItem.ChildNodes)
                        {
                            XmlAttribute nodeListItemAttribute = nodeListElementItem.GetAttributeNode(StringTable.ReadText1432());
                            ColumnDefinition columnDefinition = ExportEnvironment.GetColumnMappings().FindColumn(new Guid(nodeListItemAttribute.Value));

                            // Values that contain the token from ReadText114 are reduced to every
                            // second part. The token is replaced with the separator, the text is
                            // split on ';', and the parts at index 1, 3, 5 and so on are appended
                            // through the format string, so for p0;p1;p2;p3 the result is built
                            // from p1 and p3. Leading semicolons are then trimmed. The rewritten
                            // text is stored back into the XML element, so the saved file carries
                            // it too.
                            if (nodeListElementItem.InnerText.Contains(StringTable.ReadText114()))
                            {
                                nodeListElementItem.InnerText = nodeListElementItem.InnerText.Replace(StringTable.ReadText114(), StringTable.ReadSeparatorText());
                                string[] innerTextCollection = nodeListElementItem.InnerText.Split(new char[] { ';' });
                                int innerTextCollectionIndex = 1;
                                int innerTextCollectionHigh = innerTextCollection.Length;
                                string userValueCollection = string.Empty;
                                while (innerTextCollectionIndex < innerTextCollectionHigh)
                                {
                                    userValueCollection = string.Format(StringTable.ReadText1442(), userValueCollection, innerTextCollection[innerTextCollectionIndex]);
                                    innerTextCollectionIndex += 2;
                                }
                                nodeListElementItem.InnerText = userValueCollection.TrimStart(new char[] { ';' });
                            }
                            // A field whose destination key repeats one of the fixed keys above,
                            // or another field's key, is skipped within the same version row.
                            if (!columnValues.ContainsKey(columnDefinition.GetDestinationKey())) columnValues.Add(columnDefinition.GetDestinationKey(), nodeListElementItem.InnerText);
                        }

                        // One record is emitted for each version row, using the item's context,
                        // properties and URL together with this row's values. The map is then
                        // cleared for the next row.
                        FillExportRecord(exportItemInfo.GetContext(), exportItemInfo.GetProperties(), exportItemInfo.GetServerRelativeUrl(), directoryPath, fileFieldMappingCollectionId, columnValues);
                        columnValues.Clear();
                    }
                    // The per-file writer is closed again after the rows, so this item's records
                    // are finished before the next item starts writing.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
                    {
                        metadataWriter.Close();
                        metadataWriter = null;
                    }
                    // The table file's path combines the configured metadata folder with
                    // folderName.
                    string xmlMetadataFilePath = string.Format(StringTable.ReadStringAt24530Len22(), ExportSettings.Metadata.MetadataFileExportPath, folderName);

                    // When a file with that name already exists and masking is on, an alternate
                    // name replaces it, and the check below then works with the new path.
                    if (FileSystemHelpers.FileHelper.FileExists(xmlMetadataFilePath) && ExportSettings.FileOptions.FileMaskingOption)
                    {
                        string alternateFileName = BuildAlternateListFileName(exportItemInfo, xmlMetadataFilePath);
                        xmlMetadataFilePath = string.Format(StringTable.ReadStringAt24530Len22(), ExportSettings.Metadata.MetadataFileExportPath, alternateFileName);
                    }

                    // The table is written when the file is absent or overwriting is enabled.
                    // Otherwise the existing file stays untouched and nothing is saved.
                    if (!FileSystemHelpers.FileHelper.FileExists(xmlMetadataFilePath) || ExportSettings.FileOptions.FileOverWriteOption)
                    {
                        // The writer is disposed in finally even if Save throws, and that
                        // exception then reaches the outer catch.
                        var metadataStreamWriter = FileSystemHelpers.FileHelper.CreateFileWriter(xmlMetadataFilePath, false, Encoding.UTF8);
                        try
                        {
                            versionInfo.Save(metadataStreamWriter);
                            metadataStreamWriter.Flush();
                        }
                        finally
                        {
                            if (metadataStreamWriter != null)
                            {
                                metadataStreamWriter.Dispose();
                            }
                        }
                    }

                }

            }
            catch (Exception exception)
            {
                LogProvider.Instance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1452(), exception.Message);
            }
        }

        /// <summary>
        /// Parses a date from the version table for the item's list. The text is read with the
        /// list's date format when one is set, and as general invariant-culture text otherwise. The
        /// result is then rebuilt as text with a month name and parsed again under the list's
        /// culture. DateTime.Now comes back only if that first parse throws; a later exception is
        /// logged and the first parsed value is returned.
        /// </summary>
        private DateTime ParseDateValue(string value, RemoteSiteModel.ExportItemInfo exportItemInfo)
        {
            DateTime dateTimeSetRow = DateTime.Now;
            try
            {
                if (string.IsNullOrEmpty(exportItemInfo.GetContext().GetDateFormat().ToString()))
                {
                    dateTimeSetRow = DateTime.Parse(value, CultureInfo.InvariantCulture);
                }
                else
                {
                    dateTimeSetRow = DateTime.ParseExact(value, exportItemInfo.GetContext().GetDateFormat().ToString(), CultureInfo.InvariantCulture);
                }
                // Index 0 is an empty entry, so Month (1 to 12) selects its name directly: Month 3
                // picks the third name in the list.
                var months = new[] { "", StringTable.ReadText1132(), StringTable.ReadText1142(), StringTable.ReadText1152(), StringTable.ReadText1162(), StringTable.ReadText1172(), StringTable.ReadText1182(), StringTable.ReadText1192(), StringTable.ReadText1202(), StringTable.ReadText1212(), StringTable.ReadText1222(), StringTable.ReadText1232(), StringTable.ReadText1242() };
                // Several ToString formats of the parsed value are joined by separator strings,
                // with the month name from the table in second place, to form the text for the
                // culture-aware parse below.
                value = dateTimeSetRow.ToString(StringTable.ReadText1252()) + StringTable.ReadSeparatorText() + months[dateTimeSetRow.Month] + StringTable.ReadSeparatorText() + dateTimeSetRow.ToString(StringTable.ReadText1262()) + StringTable.ReadSeparatorText() + dateTimeSetRow.ToString(StringTable.ReadText1272()) + StringTable.ReadText1282() + dateTimeSetRow.ToString(StringTable.ReadText1292()) + StringTable.ReadText1282() + dateTimeSetRow.ToString(StringTable.ReadText1302()) + StringTable.ReadText1312();
                // The value is rebuilt as text and parsed again under the list's culture, taken as
                // UTC. When the rebuilt text cannot be parsed, the value parsed above is kept.
                var cultureInfo = new CultureInfo(exportItemInfo.GetContext().GetCultureName(), false);
                DateTime parsedLocal;
                if (DateTime.TryParse(value, cultureInfo, DateTimeStyles.AssumeUniversal, out parsedLocal)) dateTimeSetRow = parsedLocal;
            }
            catch (Exception exception)
            {
                LogProvider.Instance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1332(), exception.Message);
            }
            return dateTimeSetRow;
        }

        /// <summary>
        /// Runs at the start of each ExportItem call so that size, byte count and current names
        /// from the previous document do not carry over. Both timestamps are set to now.
        /// </summary>
        private void ResetStatistics()
        {
            fileSize = 0;
            exportStartTime = DateTime.Now;
            exportEndTime = DateTime.Now;
            exportedBytes = 0;
            currentSourceName = string.Empty;
            currentTargetName = string.Empty;
        }

        /// <summary>
        /// Clears only the current source and target names and leaves sizes and times alone, unlike
        /// ResetStatistics.
        /// </summary>
        private void ClearNames()
        {
            currentSourceName = string.Empty;
            currentTargetName = string.Empty;
        }

        /// <summary>
        /// Exports one document and, depending on the version type setting, its older versions,
        /// updating shared counters, result fields and log rows. The nested blocks each have a
        /// role. The innermost catch records errors as result -7, the next finally disposes the
        /// document and the storage writer, and the outermost finally advances progress, logs the
        /// row and refreshes the display. That outermost finally also runs when an invalid version
        /// path makes the method return early.
        /// </summary>
        internal void ExportItem(string processPath, string fileName, double fileProgressIndicator, object exportItem, Guid fileFieldMappingCollectionId, string directoryPath)
        {
            var createdSuccessfully = false;
            // Set to false whenever something is written, skipped with a reason, or fails. The
            // outer finally reads it to choose between counting a skip and reporting bytes.
            var nothingExported = true;
            // Holds the background permission export. Its result is read before each metadata
            // export, which blocks until the task has finished.
            Task<string> filesBulkTask = null;
            // The storage writer chosen for this document, disposed in the inner finally.
            IArchiveWriter csomStorageEngine = null;

            try
            {
                try
                {
                    var exportContext = new ExportContext();
                    exportContext.Owner = this;
                    exportContext.Document = null;
                    var exportStartDate = DateTime.Now;
                    var eventExportEndDate = DateTime.Now;
                    versionLabel = string.Empty;
                    ResetStatistics();

                    try
                    {
                        try
                        {
                            // An item that is not a DocumentRecord throws InvalidCastException
                            // here, which the catch below records as result -7.
                            exportContext.Document = (DocumentRecord)exportItem;

                            // These counters rise before any filtering, so skipped and failed
                            // documents count as processed too.
                            processedCount++;
                            fileCount++;
                            status = StringTable.ReadText1042();
                            exportMode = ExportSettings.FileOptions.ExportPhysicalFile ? StringTable.ReadText1052() : StringTable.ReadText0962();
                            // documentUrl and targetPath are captured here because the outer
                            // finally logs the row with them after the document has been disposed.
                            documentUrl = exportContext.Document.GetServerRelativeUrl();
                            documentFolderUrl = exportContext.Document.GetFolder().GetServerRelativeUrl();
                            targetPath = Path.Combine(processPath, fileName);
                            documentTitle = exportContext.Document.GetTitle();
                            itemState = 0;
                            resultCode = 0;
                            errorMessage = String.Empty;
                            remarks = String.Empty;
                            details = String.Empty;
                            resultText = String.Empty;
                            // Row fields are reset so that values from the previous document never
                            // show up in this document's row.
                            sizeText = StringTable.ReadEmptyMarkerText();
                            versionLabel = StringTable.ReadEmptyMarkerText();
                            lastProcessed = DateTime.Now;
                            extraInfo = String.Empty;
                            currentFileSize = ToKilobyteCount(exportContext.Document.GetSize());
                            var versionFolderName = string.Empty;

                            // ShouldExportItem decides whether the document passes the filters.
                            // Rejections go to the else branch at the end, where filterError
                            // separates a filter failure from a plain skip.
                            if (ShouldExportItem(exportContext.Document, processPath, fileName, 1))
                            {
                                if (ExportSettings.FileOptions.ExportPhysicalFile)
                                {
                                    // When either folder option is on, the folder tree is exported
                                    // before any file of this document is written.
                                    if (ExportSettings.FolderOptions.ImportTopLevelOnly ||
                                        ExportSettings.FolderOptions.ImportWithFolderStructure)
                                    {
                                        ExportFolderTree(exportContext.Document, processPath, directoryPath,
                                            fileFieldMappingCollectionId);
                                    }

                                    itemState = 0;
                                    documentTitle = exportContext.Document.GetTitle();
                                    // The storage writer is chosen in this order. A document-set
                                    // package is used when both packaging flags are on and
                                    // contentTypeId starts with the prefix from ReadText318.
                                    // Otherwise a per-file version package is used when version
                                    // packaging is on, and in all other cases a plain file writer
                                    // at processPath plus fileName.
                                    if (ExportSettings.CompressionSettings.EnablePackaging &&
                                        ExportSettings.CompressionSettings.EnableDocumentSetPackaging &&
                                        contentTypeId.StartsWith(StringTable.ReadText318(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        csomStorageEngine = new FileNameResolver(this);
                                        documentSetPackagePath = String.Format(StringTable.ReadText1062(),
                                            processPath, folderName);
                                        csomStorageEngine.OpenOrCreate(documentSetPackagePath);
                                    }
                                    else if (ExportSettings.CompressionSettings.EnablePackaging &&
                                             ExportSettings.CompressionSettings.EnableFileVersionPackaging)
                                    {
                                        csomStorageEngine = new FileNameResolver(this);
                                        csomStorageEngine.OpenOrCreate(Path.Combine(processPath, fileName + StringTable.ReadText1072()));
                                    }
                                    else
                                    {
                                        csomStorageEngine = new FileStreamWriter(this);
                                        csomStorageEngine.OpenOrCreate(Path.Combine(processPath, fileName));
                                    }
                                }

                                // Item permissions are exported on a background task started here,
                                // so they run while versions are written. Items whose
                                // server-relative URL ends with the ReadText198 marker are
                                // excluded.
                                if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions &&
                                    CurrentFieldInfo.HasPermissions() && !exportContext.Document.GetServerRelativeUrl().EndsWith(StringTable.ReadText198()))
                                {
                                    filesBulkTask = Task<string>.Factory.StartNew(exportContext.ExportPermissions);
                                }

                                // In per-file mode any open metadata writer is closed, so this
                                // document does not append to the previous document's writer.
                                if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
                                {
                                    metadataWriter.Close();
                                    metadataWriter = null;
                                }

                                // Older versions are walked only when the setting asks for more
                                // than the latest version. The current version is handled after
                                // this block either way.
                                if (ExportSettings.FileOptions.VersionType != ExportVersionType.LatestVersion)
                                {
                                    // When exportDateText is set, lastExportDate is refreshed from
                                    // it before versions are filtered.
                                    if (!string.IsNullOrEmpty(exportDateText))
                                    {
                                        lastExportDate = ParseExportDate();
                                    }

                                    var csomListItemResourceVersions = exportContext.Document.GetVersions();

                                    try
                                    {
                                        // For each version, its folder name is built and
                                        // validated, the loop stops if export was cancelled, and
                                        // the version file and metadata are written when
                                        // IsVersionIncluded accepts it. Each iteration logs its
                                        // own row in finally when logFileRow was set.
                                        foreach (ExportFileVersion csomVersionItem in csomListItemResourceVersions)
                                        {
                                            try
                                            {
                                                versionFolderName = BuildVersionFolderName(exportContext.Document, csomVersionItem.GetVersion().ToString());

                                                if (PathValidator.IsValid(versionFolderName))
                                                {
                                                    // When CanExport is false the loop ends, and the
                                                    // current version below is skipped as well because
                                                    // it checks CanExport again.
                                                    if (!CanExport)
                                                    {
                                                        break;
                                                    }

                                                    exportStartDate = csomVersionItem.GetItem().GetCreatedDate();
                                                    eventExportEndDate = csomVersionItem.GetItem().GetModifiedDate();
                                                    resultCode = 0;
                                                    errorMessage = String.Empty;
                                                    remarks = String.Empty;
                                                    details = String.Empty;
                                                    resultText = String.Empty;
                                                    sizeText = StringTable.ReadEmptyMarkerText();
                                                    versionLabel = StringTable.ReadEmptyMarkerText();
                                                    lastProcessed = DateTime.Now;
                                                    // logFileRow starts false for each version, so only
                                                    // included or invalid versions produce a row. A
                                                    // version that throws before being included is
                                                    // written only to the log provider.
                                                    logFileRow = false;

                                                    // A version is included only when one of the four
                                                    // listed version types is set and IsVersionIncluded
                                                    // accepts its number and date.
                                                    if ((ExportSettings.FileOptions.VersionType == ExportVersionType.AllVersions
                                                        || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions
                                                        || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificDateVersions
                                                        || ExportSettings.FileOptions.VersionType == ExportVersionType.MajorVersions)
                                                    && IsVersionIncluded(-1, csomVersionItem.GetVersion(), csomVersionItem.GetVersionDate()))
                                                    {
                                                        versionLabel = csomVersionItem.GetVersion().ToString();
                                                        // The size is converted with ToKilobyteCount before
                                                        // it goes into the row text and totalSize.
                                                        fileSize = ToKilobyteCount(csomVersionItem.GetSize());
                                                        sizeText = fileSize.ToString();

                                                        versionCount++;
                                                        totalSize += fileSize;
                                                        logFileRow = true;
                                                        nothingExported = false;
                                                        currentFileSize = fileSize;
                                                        string versionFilePath = string.Empty;
                                                        versionFilePath = Path.Combine(processPath, fileName);

                                                        if (ExportSettings.FileOptions.ExportPhysicalFile)
                                                        {
                                                            // PrepareExport returns the path for this version,
                                                            // laid out by VersionFolderOption. The plain Combine
                                                            // above is the path used when no physical file is
                                                            // written, and it is what the metadata export then
                                                            // receives.
                                                            versionFilePath = csomStorageEngine.PrepareExport(processPath,
                                                               exportContext.Document, csomVersionItem,
                                                                ExportSettings.FileOptions.VersionFolderOption);
                                                            // Both the out argument and the return value target
                                                            // createdSuccessfully. The return value is assigned
                                                            // after the call returns, so the returned flag is
                                                            // the one that counts.
                                                            createdSuccessfully = csomStorageEngine.WriteStream(versionFilePath,
                                                                csomVersionItem, out createdSuccessfully,
                                                                exportStartDate, eventExportEndDate);
                                                            // totalBytes grows by the document's current size
                                                            // for each version written, while exportedBytes
                                                            // grows by the version's own size and only when the
                                                            // write succeeded.
                                                            totalBytes += (ulong)exportContext.Document.GetSize();

                                                            if (createdSuccessfully)
                                                            {
                                                                exportedBytes += csomVersionItem.GetSize();
                                                            }
                                                        }

                                                        if (ExportSettings.Metadata.CreateMetadataFile)
                                                        {
                                                            if (filesBulkTask != null)
                                                            {
                                                                // Waits for the permission task, so
                                                                // permissionsResult is filled before ExportListItems
                                                                // runs.
                                                                permissionsResult = filesBulkTask.Result;
                                                            }

                                                            // Version metadata uses the version's own item,
                                                            // properties and field values with the document's
                                                            // URL, and false as the last argument, where the
                                                            // current-version call below passes true. The
                                                            // returned count is added to exportedBytes.
                                                            exportedBytes += ExportListItems(csomVersionItem.GetItem().GetContext(), csomVersionItem.GetItem().GetProperties(),
                                                                csomVersionItem.GetFieldValues(), exportContext.Document.GetServerRelativeUrl(),
                                                                versionFilePath, fileFieldMappingCollectionId, false);
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    // An invalid version folder name stops the whole
                                                    // document. The row is marked -7 and the method
                                                    // returns, but the finally blocks still log the row,
                                                    // dispose the document, version collection and
                                                    // writer, and update progress.
                                                    logFileRow = true;
                                                    resultCode = -7;
                                                    errorMessage = StringTable.ReadText1082();
                                                    resultText = StringTable.ReadStringAt6196Len68();
                                                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1092(), StringTable.ReadText1082());
                                                    return;
                                                }
                                            }
                                            catch (Exception exception)
                                            {
                                                resultCode = -7;
                                                errorMessage = exception.Message;
                                                resultText = StringTable.ReadStringAt6196Len68();
                                                LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1092(), exception.Message);
                                            }
                                            finally
                                            {
                                                // The version row's key is the document URL with the
                                                // version label between two marker strings, so each
                                                // version gets its own row.
                                                if (logFileRow)
                                                {
                                                    PrepareRow();
                                                    AddOrUpdateItemRow(exportContext.Document.GetServerRelativeUrl() + StringTable.ReadStringAt784Len2() + versionLabel + StringTable.ReadText0942(), targetPath, 1, 1, 0, 0);
                                                }
                                            }
                                        }
                                    }
                                    finally
                                    {
                                        // The version collection is disposed even when the loop
                                        // breaks or the method returns.
                                        if (csomListItemResourceVersions != null)
                                        {
                                            ((IDisposable)csomListItemResourceVersions).Dispose();
                                        }
                                    }
                                }

                                // Row fields are reset again for the current version, overwriting
                                // whatever the last older version left in them.
                                resultCode = 0;
                                errorMessage = String.Empty;
                                details = String.Empty;
                                remarks = String.Empty;
                                resultText = String.Empty;
                                sizeText = StringTable.ReadEmptyMarkerText();
                                versionLabel = StringTable.ReadEmptyMarkerText();
                                lastProcessed = DateTime.Now;
                                logFileRow = false;
                                // The current version's label and size come from the document's
                                // field values under fixed field names. The cast throws if the
                                // label value is not a string.
                                versionLabel = (string)exportContext.Document.GetFieldValues()[StringTable.ReadStringAt3606Len48()];
                                fileSize = ToKilobyteCount(Convert.ToInt64(exportContext.Document.GetFieldValues()[StringTable.ReadStringAt1942Len24()]));
                                var v9fY91 = 0.0;
                                double.TryParse(versionLabel.Replace(StringTable.ReadText0532(), ""), out v9fY91);
                                sizeText = fileSize.ToString();

                                // The current version goes ahead when any of the listed version
                                // types is set and IsVersionIncluded accepts the current version
                                // number and modified date.
                                if ((ExportSettings.FileOptions.VersionType == ExportVersionType.LatestVersion
                                      || ExportSettings.FileOptions.VersionType == ExportVersionType.AllVersions
                                      || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions
                                      || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificDateVersions
                                      || ExportSettings.FileOptions.VersionType == ExportVersionType.MajorVersions)
                                    && IsVersionIncluded(-1, exportContext.Document.GetCurrentVersion(), exportContext.Document.GetModifiedDate()))
                                {
                                    try
                                    {
                                        if (CanExport)
                                        {
                                            totalSize += fileSize;
                                            currentFileSize = fileSize;
                                            logFileRow = true;
                                            nothingExported = false;
                                            exportStartDate = exportContext.Document.GetCreatedDate();
                                            eventExportEndDate = exportContext.Document.GetModifiedDate();
                                            string exportFilePath = String.Empty;
                                            exportFilePath = Path.Combine(processPath, exportContext.Document.GetName());
                                            // A latest-version folder is created only when the
                                            // version file option is off and the
                                            // latest-version-folder option is on.
                                            var createVersionFolder = !ExportSettings.FileOptions.VersionFileOption &&
                                                                      ExportSettings.FileOptions.CreateLatestVersionFolder;

                                            if (ExportSettings.FileOptions.ExportPhysicalFile)
                                            {
                                                exportFilePath = csomStorageEngine.PrepareExport(processPath,
                                                    exportContext.Document, null, createVersionFolder);
                                                // Here the original exportItem object is written
                                                // rather than a version object, and
                                                // createdSuccessfully again takes the returned flag.
                                                createdSuccessfully = csomStorageEngine.WriteStream(exportFilePath, exportItem,
                                                    out createdSuccessfully, exportStartDate, eventExportEndDate);
                                                totalBytes += (ulong)exportContext.Document.GetSize();

                                                if (createdSuccessfully)
                                                {
                                                    exportedBytes += exportContext.Document.GetSize();
                                                }
                                            }

                                            if (ExportSettings.Metadata.CreateMetadataFile)
                                            {
                                                if (filesBulkTask != null)
                                                {
                                                    permissionsResult = filesBulkTask.Result;
                                                }

                                                exportedBytes += ExportListItems(exportContext.Document.GetContext(), exportContext.Document.GetProperties(),
                                                    exportContext.Document.GetFieldValues(), exportContext.Document.GetServerRelativeUrl(),
                                                    exportFilePath, fileFieldMappingCollectionId, true);

                                                // In per-file mode the writer is closed right after
                                                // this document's metadata, so the next document
                                                // starts a new one.
                                                if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
                                                {
                                                    metadataWriter.Close();
                                                    metadataWriter = null;
                                                }
                                            }

                                            // resultCode was reset to 0 above, so the file row is
                                            // upserted only if one of the calls in between set it
                                            // to 1.
                                            if (resultCode == 1)
                                            {
                                                UpsertFileRow(exportContext.Document.GetServerRelativeUrl(), lastProcessed, currentExtension,
                                                    exportContext.Document.GetCurrentVersion().ToString());
                                            }

                                            // The exported counts rise whenever CanExport held,
                                            // whether or not the write succeeded.
                                            exportedFileCount++;
                                            exportedItemCount++;
                                        }
                                    }
                                    catch (Exception exception)
                                    {
                                        resultCode = -7;
                                        errorMessage = exception.Message;
                                        resultText = StringTable.ReadStringAt6196Len68();
                                        LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1102(), exception.Message);
                                    }
                                }
                                else if (string.IsNullOrEmpty(resultText) && statusDetails.Contains(StringTable.ReadText296()))
                                {
                                    // A current version that was not included is counted as
                                    // skipped only when no result text is set yet and
                                    // statusDetails contains the ReadText296 marker.
                                    logFileRow = true;
                                    skippedCount++;
                                    nothingExported = false;
                                    resultText = StringTable.ReadText229();
                                }
                            }
                            else
                            {
                                // A document rejected by ShouldExportItem is counted as skipped
                                // and logged. A filter error gives result -4 with its message;
                                // otherwise a plain skip text is used, unless a result text is
                                // already set.
                                logFileRow = true;
                                skippedCount++;

                                if (!string.IsNullOrEmpty(filterError))
                                {
                                    nothingExported = false;
                                    resultCode = -4;
                                    resultText = StringTable.ReadText0992();
                                    errorMessage = filterError;
                                }
                                else if (string.IsNullOrEmpty(resultText))
                                {
                                    nothingExported = false;
                                    resultText = StringTable.ReadText229();
                                }
                            }
                        }
                        catch (Exception exception)
                        {
                            // Any error while processing the document marks it as failed with
                            // result -7 and is logged, and the finally below still disposes
                            // resources.
                            createdSuccessfully = false;
                            resultCode = -7;
                            errorMessage = exception.Message;
                            resultText = StringTable.ReadStringAt6196Len68();
                            nothingExported = false;
                            LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1112(), exception.Message);
                        }
                    }
                    finally
                    {
                        // Once processing ends, the document is disposed and detached from the
                        // context, whatever the outcome.
                        if (exportContext.Document != null)
                        {
                            exportContext.Document.Dispose();
                            exportContext.Document = null;
                            exportItem = null;
                        }

                        if (csomStorageEngine != null)
                        {
                            csomStorageEngine.Dispose();
                        }
                    }
                }
                catch (Exception exception)
                {
                    // Errors outside the inner block, such as one thrown while disposing, are
                    // recorded in the same way.
                    createdSuccessfully = false;
                    resultCode = -7;
                    errorMessage = exception.Message;
                    resultText = StringTable.ReadStringAt6196Len68();
                    nothingExported = false;
                    LogProvider.Instance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1122(), exception.Message);
                }
            }
            finally
            {
                // Progress advances by this document's share whether it succeeded, failed or was
                // skipped.
                processedProgress += fileProgressIndicator;

                // When nothing was exported and export was not cancelled, the document is counted
                // as skipped with its own text. Otherwise the bytes are added to the license
                // count, and the tracker gets one update with exportedBytes and the storage limit.
                if (nothingExported && CanExport)
                {
                    logFileRow = true;
                    skippedCount++;
                    resultText = StringTable.ReadText1022();
                }
                else
                {
                    LicenseChecker.AddExportedBytes(exportedBytes);
                    ProgressTracker.BeginUpdate();
                    ProgressTracker.UpdateProgress(progressTotal, progressCurrent, exportedBytes, 1, ExportSettings.GetStorageMaximumLimit());
                    ProgressTracker.EndUpdate();
                }

                // The document row is logged with the URL and path captured at the start, because
                // the document itself is already disposed.
                if (logFileRow)
                {
                    PrepareRow();
                    AddOrUpdateItemRow(documentUrl, targetPath, 1, 1, 0, 0);
                }

                RefreshProgress();
                // lastExportDate is set to now after each document, replacing any value parsed
                // from exportDateText.
                lastExportDate = DateTime.Now;
            }

            // The permission task is disposed only when it ran to completion; a task that is still
            // running, faulted or cancelled is left alone.
            if (filesBulkTask != null && filesBulkTask.Status == TaskStatus.RanToCompletion)
            {
                filesBulkTask.Dispose();
                filesBulkTask = null;
            }
        }
        #endregion
    }
}
