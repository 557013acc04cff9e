/*
 * Writes the metadata for one exported item. ExportData creates metadataWriter on first use, fills
 * the fixed columns (permissions, paths, title, version statistics, file name), then calls
 * ApplyDisplayFormats, which stores each field's value in pu on the settingsTable entries.
 * ExportData then walks columnMappings.bwq and passes each field's pu to WriteCellValue, which
 * picks a formatter from a custom or metadata format or from the field type and hands one string
 * to metadataWriter.ButXn. Most errors are logged and absorbed; per-field errors gathered in
 * ApplyDisplayFormats are added to statusMessage, which ExportData's finally turns into a
 * terminated result. Instance state (settingsTable, statusMessage, ExceptionString, lastResponse,
 * resultIndex, processedCount) carries results between these calls.
 */
#region Namespaces

using System;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Data;

using System.Linq;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Web;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using ExportStrings = a.ExportStrings;

#endregion Namespaces

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        #region Private Methods
        /// <summary>
        /// Sets pu on every settingsTable entry that matches a mapped field, so ExportData's field
        /// loop can read it. Fields without a ColumnEntry are skipped and keep whatever they held.
        /// With isHtmTags the value comes from fieldList by internal name; otherwise it comes from
        /// options by EncodeFieldName(e3qLTZ). Per-field errors are collected in exceptionFields
        /// and appended to statusMessage at the end.
        /// </summary>
        private void ApplyDisplayFormats(RemoteSiteModel.DocumentEntry list, bool isHtmTags, Hashtable fieldList, Hashtable options)
        {
            object value = null;
            string internalFieldName = string.Empty;
            ColumnEntry fieldSetting = default(ColumnEntry);
            StringBuilder exceptionFields = new StringBuilder();
            // Starts as the invariant culture; if building the list's locale culture throws, the
            // outer catch ends the method before any field is processed.
            CultureInfo culture = CultureInfo.InvariantCulture;
            try
            {
                // Passing false ignores user overrides, so parsing and formatting follow the
                // list's locale settings only.
                culture = new CultureInfo(list.GetLocaleId(), false);
                foreach (RemoteSiteModel.FieldMapping field in columnMappings.bwq)
                {
                    fieldSetting = default(ColumnEntry);
                    internalFieldName = field.GetInternalName();
                    // Only values stored as ColumnEntry are processed; a missing key yields null,
                    // fails this test and the field is skipped.
                    if (!(settingsTable[internalFieldName] is ColumnEntry))
                    {
                        continue;
                    }
                    fieldSetting = (ColumnEntry)settingsTable[internalFieldName];
                    // Resetting value matters: a field found neither through fieldList nor through
                    // options reaches the end of the loop and gets this null as its pu.
                    value = null;

                    // With isHtmTags set, options is never consulted for any field; values come
                    // only from fieldList.
                    if (isHtmTags)
                    {
                        try
                        {
                            #region taking field value

                            // A null fieldList leaves value null, so the entry ends with a null
                            // pu.
                            if (fieldList != null)
                            {
                                value = fieldList[internalFieldName];
                            }

                            #endregion
                        }
                        catch (Exception ex)
                        {
                            // A failed lookup is recorded with the field's BYp5WZ result and the
                            // message; the finally below still stores the null value.
                            exceptionFields.AppendFormat(ExportStrings.ExceptionFieldsFormat, field.BYp5WZ(), ex.Message);

                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FieldValueLogCategory, ExportStrings.ExceptionFieldValue, new object[] { field.BYp5WZ(), internalFieldName, fieldSetting.eHtMe, ex.Message });
                        }
                        finally
                        {
                            // Runs even after a failed lookup, so the entry is always written
                            // back, with a null pu in that case.
                            fieldSetting.pu = value;

                            if (value != null)
                            {
                                // Only fields whose fPbqP equals the DateTime or Date type text
                                // are reformatted; all other values are stored unchanged.
                                if (fieldSetting.fPbqP == ExportStrings.DateTimeText || fieldSetting.fPbqP == ExportStrings.DateText)
                                {
                                    DateTime result = DateTime.Now;
                                    // When pt is set, the value is cut to the culture's short date
                                    // pattern only if the server family is SPOnline, the list's
                                    // __n44743630dc4ac83e8f128480() returns 1 and the text parses;
                                    // otherwise it stays as read.
                                    if (fieldSetting.pt)
                                    {
                                        if (list.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SPOnline 
                                            && list.__n44743630dc4ac83e8f128480() == 1 
                                            && DateTime.TryParse(fieldSetting.pu.ToString(), culture, DateTimeStyles.None, out result))
                                        {
                                            fieldSetting.pu = result.ToString(culture.DateTimeFormat.ShortDatePattern, culture);
                                        }
                                    }
                                    else
                                    {
                                        // A value without an offset is read as UTC, and because
                                        // AdjustToUniversal is not given, the result is converted
                                        // to local time before being written with the culture's
                                        // default format. Text that does not parse keeps its raw
                                        // form.
                                        if (DateTime.TryParse(fieldSetting.pu.ToString(), culture, DateTimeStyles.AssumeUniversal, out result))
                                        {
                                            fieldSetting.pu = result.ToString(culture);
                                        }
                                    }
                                }
                            }

                            // Written back so settingsTable holds the updated entry.
                            settingsTable[internalFieldName] = fieldSetting;
                        }

                        continue;
                    }

                    // The key here is the encoded e3qLTZ, not the internal name that keys
                    // settingsTable.
                    if (options != null && options.ContainsKey(FieldNameResolver.FieldNameNormalizer.EncodeFieldName(fieldSetting.e3qLTZ)))
                    {
                        value = options[FieldNameResolver.FieldNameNormalizer.EncodeFieldName(fieldSetting.e3qLTZ)];

                        // pu gets the raw value first, so any formatting step that fails or does
                        // not match leaves the raw value in place.
                        fieldSetting.pu = value;

                        try
                        {
                            try
                            {
                                #region formatting field value

                                if (value != null)
                                {
                                    if (fieldSetting.fPbqP == ExportStrings.DateTimeText || fieldSetting.fPbqP == ExportStrings.DateText)
                                    {
                                        DateTime result = DateTime.Now;

                                        // With eHtMe set, DateFormat1, then DateFormat2, then a
                                        // general parse are tried, and the first success wins.
                                        // Only the first attempt adds AdjustToUniversal, so its
                                        // result stays UTC while the other two are converted to
                                        // local time. If pt is set, nothing is tried.
                                        if (fieldSetting.eHtMe)
                                        {
                                            if (!fieldSetting.pt)
                                            {
                                                if (DateTime.TryParseExact(fieldSetting.pu.ToString(), ExportStrings.DateFormat1, culture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result))
                                                {
                                                    fieldSetting.pu = result.ToString(culture);
                                                }
                                                else if (DateTime.TryParseExact(fieldSetting.pu.ToString(), ExportStrings.DateFormat2, culture, DateTimeStyles.AssumeUniversal, out result))
                                                {
                                                    fieldSetting.pu = result.ToString(culture);
                                                }
                                                else if (DateTime.TryParse(fieldSetting.pu.ToString(), culture, DateTimeStyles.AssumeUniversal, out result))
                                                {
                                                    fieldSetting.pu = result.ToString(culture);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Without eHtMe only the general parse is tried, again
                                            // only when pt is false.
                                            if (!fieldSetting.pt && DateTime.TryParse(fieldSetting.pu.ToString(), culture, DateTimeStyles.AssumeUniversal, out result))
                                            {
                                                fieldSetting.pu = result.ToString(culture);
                                            }
                                        }
                                    }
                                }

                                // User and group values are resolved only when their text contains
                                // FormatId; the part C5vhlZ extracts is looked up through
                                // ExportConfig's web with UserNameQueryType.Online.
                                if (value != null && fieldSetting.fPbqP == ExportStrings.UsersAndGroupsText)
                                {
                                    try
                                    {
                                        if (value.ToString().Contains(ExportStrings.FormatId))
                                        {
                                            string pattern = RemoteSiteModel.AttachmentItem.C5vhlZ(value.ToString());

                                            fieldSetting.pu = ExportConfig.GetWeb().ResolveUserName(pattern, UserNameQueryType.Online);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failed resolution is only logged; it is not added to
                                        // exceptionFields, and pu keeps the raw value.
                                        Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FieldValueLogCategory, ExportStrings.GetResolvedUserValueFailure, new object[] { field.BYp5WZ(), internalFieldName, ex.Message });
                                    }
                                }

                                #endregion
                            }
                            catch (Exception ex)
                            {
                                // Other formatting errors are both collected for statusMessage and
                                // logged.
                                exceptionFields.AppendFormat(ExportStrings.ExceptionFieldsFormat, field.BYp5WZ(), ex.Message);

                                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FieldValueLogCategory, ExportStrings.ExceptionFieldValue, new object[] { field.BYp5WZ(), internalFieldName, fieldSetting.eHtMe, ex.Message });
                            }
                        }
                        finally
                        {
                            // The entry is written back even after an error, holding the raw or
                            // partly formatted value.
                            settingsTable[internalFieldName] = fieldSetting;
                        }

                        continue;
                    }

                    // Reached when options is null or lacks the key; pu is set to the null from
                    // the reset above, which ExportData turns into an empty value or the
                    // content-type fallback.
                    fieldSetting.pu = value;

                    settingsTable[internalFieldName] = fieldSetting;
                }
                // The finally below still runs on this return.
                return;

            }
            catch (Exception ex)
            {
                // An exception escaping the loop stops the remaining fields; entries already
                // written back keep their values. internalFieldName is the field in progress, or
                // empty if the culture could not be built.
                exceptionFields.AppendFormat(ExportStrings.ExceptionFieldsFormat, internalFieldName, ex.Message);

                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FieldValueLogCategory, ExportStrings.ExceptionFieldValue, ex.Message);
            }
            finally
            {
                // Runs on the normal return as well. The last two characters are removed before
                // the text joins statusMessage, and any non-empty statusMessage later makes
                // ExportData's finally mark the item terminated.
                if (exceptionFields.Length > 0)
                {
                    exceptionFields.Remove(exceptionFields.Length - 2, 2);

                    statusMessage = AppendPathSegment(exceptionFields.ToString(), statusMessage);
                }
            }
        }

        /// <summary>
        /// Writes one cell for a field, choosing the formatter by the column type. Any exception is
        /// logged and an empty cell is written in its place, so later cells keep their columns.
        /// </summary>
        private void WriteCellValue(ColumnEntry fieldSetting, RemoteSiteModel.FieldMapping field, ExportRequests.ListItem2 rawItem)
        {
            try
            {
                // A NestsProvision type is replaced by the field's own type string when it has
                // one, and all dispatch below uses the replaced type.
                if (string.Equals(fieldSetting.fPbqP, ExportStrings.NestsProvision) && !string.IsNullOrEmpty(field.GetTypeAsString()))
                {
                    fieldSetting.fPbqP = field.GetTypeAsString();
                }

                MetadataFormats matchingFormat = null;

                // With custom formats present, matching uses the field's type name and BYp5WZ; if
                // that gives nothing with a customFormat, the standard format for fPbqP is tried.
                // With no custom formats, FindMetadataFormat can run twice for the same type.
                if (ExportSettings.Metadata.MetadataCustomFormats.Count > 0)
                {
                    matchingFormat = FindCustomFormat(field.GetFieldTypeName(), field.BYp5WZ());
                }
                else
                {
                    matchingFormat = FindMetadataFormat(fieldSetting.fPbqP.ToString());
                }

                if (matchingFormat == null || matchingFormat.customFormat == null)
                {
                    matchingFormat = FindMetadataFormat(fieldSetting.fPbqP.ToString());
                }

                // A format is used only when it carries a customFormat; it gets this column's ps
                // text as columnName before WriteFieldValue runs, and no branch below is tried.
                if (matchingFormat != null && matchingFormat.customFormat != null)
                {
                    matchingFormat.columnName = fieldSetting.ps.ToString();

                    WriteFieldValue(fieldSetting.fPbqP, fieldSetting.pu.ToString(), field, matchingFormat, rawItem);

                }
                else if (string.Equals(fieldSetting.V5SPPZ, ExportStrings.FileSizeField) || string.Equals(fieldSetting.V5SPPZ, ExportStrings.FileSizeDisplayField))
                {
                    // Size text that fails to parse is written as 0; a parsed value goes through
                    // ToRoundedKilobytes and is written with the current culture's number format.
                    double s = 0d;

                    if (double.TryParse(fieldSetting.pu.ToString(), out s))
                    {
                        s = ToRoundedKilobytes(s);
                    }

                    metadataWriter.ButXn(s.ToString(), false);
                }
                else if (string.Equals(fieldSetting.fPbqP, ExportStrings.ChoiceType) || string.Equals(fieldSetting.fPbqP, ExportStrings.MultiChoiceType))
                {
                    // Choice and multi-choice values are both mapped with ChoiceType as the kind.
                    metadataWriter.ButXn(MapRoleValue(fieldSetting.pu.ToString(), ExportStrings.ChoiceType), false);
                }
                else if (string.Equals(fieldSetting.fPbqP, ExportStrings.IndexedChoiceType))
                {
                    metadataWriter.ButXn(GetXmlValueByIndex(field, fieldSetting.pu.ToString()), false);
                }
                else if (string.Equals(fieldSetting.fPbqP, ExportStrings.CurrencyType))
                {
                    string currencySymbol = string.Empty;

                    // The symbol comes from the culture whose LCID is in the field's attribute;
                    // without the attribute the output starts with the Hyphen text. A non-numeric
                    // LCID throws, and the outer catch passes an empty string instead.
                    if (field.Vkdgi().Attributes[ExportStrings.LcidAttribute] != null)
                    {
                        currencySymbol = new CultureInfo(Convert.ToInt32(field.Vkdgi().Attributes[ExportStrings.LcidAttribute].Value)).NumberFormat.CurrencySymbol;
                    }

                    metadataWriter.ButXn(currencySymbol + ExportStrings.Hyphen + fieldSetting.pu.ToString(), false);
                }
                else if (string.Equals(fieldSetting.fPbqP, ExportStrings.CheckBoxType))
                {
                    string exportToken = string.Empty;

                    // exportToken is filled by rcq6mZ through ref; the returned data is written
                    // only when the token stays empty, otherwise the raw value is written.
                    string exportedData = requestManager.MFcEb().rcq6mZ(ExportLicense.__n1953fde343b39b9acb0f4be5(), requestManager, fieldSetting.pu.ToString(), ExportConfig, ref exportToken);

                    if (string.IsNullOrEmpty(exportToken))
                    {
                        metadataWriter.ButXn(exportedData, false);
                    }
                    else
                    {
                        metadataWriter.ButXn(fieldSetting.pu.ToString(), false);
                    }
                }
                else if (string.Equals(fieldSetting.fPbqP, ExportStrings.NumberText))
                {
                    // Output uses the owner list's culture, while the parsing below uses the
                    // current or invariant culture.
                    CultureInfo culture = new CultureInfo(field.GetOwnerList().GetLocaleId(), false);

                    if (field.__n99268b25ffc647b973f618d3())
                    {
                        double doubleValue = 0d;
                        int intValue = 0;

                        // If the value parses as neither int nor double, the raw text is written,
                        // so later columns stay aligned.
                        if (int.TryParse(fieldSetting.pu.ToString(), out intValue))
                        {
                            // This int.TryParse uses the current culture. A stored 1 becomes 100
                            // before PercentageFormat is applied.
                            intValue = intValue * 100;

                            metadataWriter.ButXn(String.Format(ExportStrings.PercentageFormat, intValue.ToString(ExportStrings.DefaultDecimalFormat2, culture)), false);
                        }
                        else if (double.TryParse(fieldSetting.pu.ToString(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out doubleValue))
                        {
                            // This parse is invariant, so a stored 0.25 becomes 25 before
                            // formatting.
                            doubleValue = doubleValue * 100;

                            metadataWriter.ButXn(String.Format(ExportStrings.PercentageFormat, doubleValue.ToString(ExportStrings.DefaultDecimalFormat2, culture)), false);
                        }
                        else
                        {
                            metadataWriter.ButXn(fieldSetting.pu.ToString(), false);
                        }
                    }
                    else
                    {
                        // Decimal places default to ExportNumberOfDecimals and are replaced by the
                        // field's DecimalsValue attribute when present.
                        string decimals = ExportStrings.ExportNumberOfDecimals;

                        string pv = fieldSetting.pu.ToString();

                        if (field.Vkdgi().Attributes[ExportStrings.DecimalsValue] != null)
                        {
                            decimals = field.Vkdgi().Attributes[ExportStrings.DecimalsValue].Value;
                        }

                        int i_decimals = -1;

                        double d_decimals = -1.0;

                        int _pv = -1;

                        // int.TryParse and double.TryParse here use the invariant culture,
                        // not the list culture used for output.
                        if (int.TryParse(fieldSetting.pu.ToString(), NumberStyles.Integer, CultureInfo.InvariantCulture, out _pv))
                        {
                            // A decimals count that parses and is not -1 is filled into
                            // DefaultDecimalFormat; an unparsable count or -1 falls back to
                            // DefaultIntegerFormat2.
                            if (int.TryParse(decimals.Trim(), out i_decimals) && i_decimals != -1)
                            {
                                pv = _pv.ToString(string.Format(ExportStrings.DefaultDecimalFormat, i_decimals), culture);
                            }
                            else
                            {
                                pv = _pv.ToString(ExportStrings.DefaultIntegerFormat2, culture);
                            }
                        }
                        else if (double.TryParse(fieldSetting.pu.ToString(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out d_decimals))
                        {
                            if (int.TryParse(decimals.Trim(), out i_decimals) && i_decimals != -1)
                            {
                                pv = d_decimals.ToString(string.Format(ExportStrings.DefaultDecimalFormat, i_decimals), culture);
                            }
                            else
                            {
                                try
                                {
                                    // With no fixed count, the digits after '.' in the
                                    // NumberFormatForSplitting rendering set the precision. If
                                    // that rendering has no '.', Split returns one part, index 1
                                    // throws, the error is logged, and pv keeps the raw text.
                                    int c_decimals = d_decimals.ToString(ExportStrings.NumberFormatForSplitting).Split('.')[1].Length;

                                    pv = d_decimals.ToString(ExportStrings.DefaultDecimalFormat2 + Convert.ToString(c_decimals), culture);
                                }
                                catch (Exception exp)
                                {
                                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.MetadataLogCategory, ExportStrings.ExceptionDecimals, exp.Message);
                                }
                            }
                        }

                        // Reached on every path of this branch, so one value is written; text that
                        // parses as neither number is written unchanged.
                        metadataWriter.ButXn(pv, false);
                    }
                }
                else if (string.Equals(fieldSetting.fPbqP, ExportStrings.WorkflowStatus))
                {
                    // The latest value is read only when OHLkV is true, rawItem exists and
                    // LatestVersion export is selected; otherwise the stored value is used.
                    if (field.OHLkV() && rawItem != null && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LatestVersion)
                    {
                        try
                        {
                            string data = string.Empty;

                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ProvisioningStatusColumn, ExportStrings.ReadingLatestVersion, field.GetDisplayName());

                            // rawItem is cast with as, so an item that is not an ExportJob reaches
                            // rQfWqZ as null.
                            data = field.rQfWqZ(rawItem as RemoteSiteModel.ExportJob);

                            // When IsList is true the returned text is HTML-decoded before it is
                            // written.
                            if (metadataWriter.IsList)
                            {
                                data = HttpUtility.HtmlDecode(data);
                            }

                            metadataWriter.ButXn(data, false);
                        }
                        catch (Exception ex)
                        {
                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ProvisioningStatusColumn, ExportStrings.WithLatestVersionException, ex.Message);

                            // On failure the stored value is used instead: when IsList is true it
                            // is HTML-decoded and stripped with HtmlTagPattern, and a stripping
                            // error is logged while the decoded text is still written.
                            if (metadataWriter.IsList)
                            {
                                string cleaner = HttpUtility.HtmlDecode(fieldSetting.pu.ToString());

                                try
                                {
                                    if (cleaner.Contains(ExportStrings.htmlTagStart))
                                    {
                                        cleaner = Regex.Replace(cleaner, ExportStrings.HtmlTagPattern, string.Empty);
                                    }
                                }
                                catch (Exception exseperator)
                                {
                                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.MetadataLogCategory, ExportStrings.ExceptionStripping, new object[] { ExportStrings.StatusWithLatestVersion, exseperator.Message });
                                }

                                metadataWriter.ButXn(cleaner, false);
                            }
                            else
                            {
                                metadataWriter.ButXn(fieldSetting.pu.ToString(), false);
                            }
                        }
                    }
                    else
                    {
                        // Same cleanup as the fallback above, logged under StatusAndDescription
                        // instead of StatusWithLatestVersion.
                        if (metadataWriter.IsList)
                        {
                            string cleaner = HttpUtility.HtmlDecode(fieldSetting.pu.ToString());

                            try
                            {
                                if (cleaner.Contains(ExportStrings.htmlTagStart))
                                {
                                    cleaner = Regex.Replace(cleaner, ExportStrings.HtmlTagPattern, string.Empty);
                                }
                            }
                            catch (Exception exseperator)
                            {
                                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.MetadataLogCategory, ExportStrings.ExceptionStripping, new object[] { ExportStrings.StatusAndDescription, exseperator.Message });
                            }

                            metadataWriter.ButXn(cleaner, false);
                        }
                        else
                        {
                            metadataWriter.ButXn(fieldSetting.pu.ToString(), false);
                        }
                    }
                }
                else
                {
                    // All other types pass the stored value's text unchanged.
                    metadataWriter.ButXn(fieldSetting.pu.ToString(), false);
                }
            }
            catch (Exception ex)
            {
                // Any error is logged under ExceptionStripping, then an empty string goes to ButXn
                // so this field still gets a value.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.MetadataLogCategory, ExportStrings.ExceptionStripping, ex.Message);

                metadataWriter.ButXn(string.Empty, false);
            }
        }

        /// <summary>
        /// Writes one item's metadata and returns the total length of the pu texts written for its
        /// fields, or 0 when the writer cannot be set up or processing fails. Results are also
        /// reported through resultIndex (1 on save, -1 on failure), lastResponse, statusMessage and
        /// ExceptionString.
        /// </summary>
        private double ExportData(RemoteSiteModel.DocumentEntry list, Hashtable fieldList, Hashtable options,
            string providerKeyValue, string customValues, string mdProvider, string otherValues, Guid listID, bool includeHtmTags, ExportRequests.ListItem2 rawItem, Dictionary<string, string> versionInfo)
        {
            double counts = 0;

            // Collects the pu text of each written field; only its length is returned.
            var startTemp = new StringBuilder();

            // The writer is created on first use and reused for later items.
            if (metadataWriter == null)
            {
                WriteItemMetadata(list, listID, mdProvider, otherValues, provFolderList);

                // A failed writer cancels the task and returns before the try below, so the
                // statusMessage handling in its finally does not run for this item.
                if (!metadataWriter.IsSuccessful)
                {
                    CancelTask();

                    ExceptionString = ExportStrings.MetadataWriterInitFailed;

                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExceptionText, ExportStrings.ItemVersionHistoryExportException, ExceptionString);

                    WriteCompletedItem();
                    return 0;
                }
            }

            try
            {
                // A fresh WinLogTemp per item; text left in it after the fields are written
                // becomes ExceptionString.
                WinLogTemp = new StringBuilder();

                #region PERMISSIONS

                // Permission columns need both permission export and item-level permissions; the
                // inheritance column also needs CreateInheritedColumn and reflects
                // itemUniqueRoleAssignment.
                if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions)
                {
                    metadataWriter.SetValue(permissionsColumn, itemPermissionsString);

                    if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        if (itemUniqueRoleAssignment)
                        {
                            metadataWriter.SetValue(inheritanceColumn, ExportStrings.UniqueItemPermissions);
                        }
                        else
                        {
                            metadataWriter.SetValue(inheritanceColumn, ExportStrings.InheritItemParentPermissions);
                        }
                    }
                }

                #endregion PERMISSIONS


                #region Others

                try
                {
                    // A missing writer or settingsTable fails the item with
                    // InvalidExportTargetLocation instead of throwing.
                    if (metadataWriter != null && settingsTable != null)
                    {
                        // IsList is false only when the list's __n44743630dc4ac83e8f128480()
                        // returns 1; WriteCellValue's HTML decoding and tag stripping depend on
                        // this flag.
                        if (list.__n44743630dc4ac83e8f128480() == 1)
                        {
                            metadataWriter.IsList = false;
                        }
                        else
                        {
                            metadataWriter.IsList = true;
                        }

                        #region Full path
                        metadataWriter.SetValue(fullPathColumn, providerKeyValue);

                        #endregion Full path

                        #region physical file

                        // The physical file column is set only for that same result of 1, and only
                        // when physical files are exported.
                        if (ExportSettings.FileOptions.ExportPhysicalFile && list.__n44743630dc4ac83e8f128480() == 1)
                        {
                            metadataWriter.SetValue(HeaderPhysicalFile, customValues);
                        }

                        #endregion Physical file

                        #region Path

                        // The folder path is the full path up to its last ColumnSeperator. If the
                        // separator is absent, LastIndexOf gives -1, Remove throws, and the catch
                        // below fails the item.
                        providerKeyValue = providerKeyValue.Remove(providerKeyValue.LastIndexOf(ExportStrings.ColumnSeperator));

                        metadataWriter.SetValue(folderPathColumn, providerKeyValue);

                        #endregion Path

                        #region title
                        // Lookup order depends on the same method: for 1 it is Title1, Title2,
                        // then Title; otherwise Title2, then Title. A present key with a null
                        // value gives an empty title.
                        if (list.__n44743630dc4ac83e8f128480() == 1)
                        {
                            if (fieldList.Contains(ExportStrings.Title1))
                            {
                                metadataWriter.SetValue(titleColumn, fieldList[ExportStrings.Title1] != null ? fieldList[ExportStrings.Title1].ToString() : string.Empty);
                            }
                            else if (fieldList.Contains(ExportStrings.Title2))
                            {
                                metadataWriter.SetValue(titleColumn, fieldList[ExportStrings.Title2] != null ? fieldList[ExportStrings.Title2].ToString() : string.Empty);
                            }
                            else
                            {
                                metadataWriter.SetValue(titleColumn, fieldList[ExportStrings.Title] != null ? fieldList[ExportStrings.Title].ToString() : string.Empty);
                            }
                        }
                        else
                        {
                            if (fieldList.Contains(ExportStrings.Title2))
                            {
                                metadataWriter.SetValue(titleColumn, fieldList[ExportStrings.Title2] != null ? fieldList[ExportStrings.Title2].ToString() : string.Empty);
                            }
                            else
                            {
                                metadataWriter.SetValue(titleColumn, fieldList[ExportStrings.Title] != null ? fieldList[ExportStrings.Title].ToString() : string.Empty);
                            }
                        }

                        #endregion Title

                        #region GetVersionStatistics

                        // Written only when RxXYXZ() on the request manager is at least 16 and
                        // versionInfo has entries; each column takes its key's value or an empty
                        // string, and errors are only logged.
                        if (list.GetWeb().RequestManager.rPkULZ().RxXYXZ() >= 16 && versionInfo.Count > 0)
                        {
                            try
                            {
                                metadataWriter.SetValue(sourceUrlColumn, versionInfo.ContainsKey(ExportStrings.SourceURL) ? versionInfo[ExportStrings.SourceURL] : string.Empty);
                                metadataWriter.SetValue(exportedByColumn, versionInfo.ContainsKey(ExportStrings.VersionTitle) ? versionInfo[ExportStrings.VersionTitle] : string.Empty);
                                metadataWriter.SetValue(exportedOnColumn, versionInfo.ContainsKey(ExportStrings.CreatedSource) ? versionInfo[ExportStrings.CreatedSource] : string.Empty);
                                metadataWriter.SetValue(exportedWebColumn, versionInfo.ContainsKey(ExportStrings.Id) ? versionInfo[ExportStrings.Id] : string.Empty);
                                metadataWriter.SetValue(exportedWebUrlColumn, versionInfo.ContainsKey(ExportStrings.ProcessedCount) ? versionInfo[ExportStrings.ProcessedCount] : string.Empty);
                            }
                            catch (Exception ex)
                            {
                                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.VersionHistoryLogCategory, ExportStrings.ExceptionVersionHistoryStatistics, ex.Message);
                            }
                        }

                        #endregion GetVersionStatistics


                        // For XLSX the file name column is skipped; file values may be appended
                        // after the fields instead.
                        if (ExportSettings.Metadata.MetadataFileFormat != MetadataOptions.MetadataFileType.XLSX)
                        {
                            metadataWriter.SetValue(fileNameColumn, customValues);
                        }

                        if (metadataWriter.IsSuccessful)
                        {
                            // The start tag gets ExportConfig's __n44743630dc4ac83e8f128480() as
                            // text and a flag that is true when physical files are not exported.
                            string count = ExportConfig.__n44743630dc4ac83e8f128480().ToString();

                            metadataWriter.UpdateStartTag(count, !ExportSettings.FileOptions.ExportPhysicalFile);

                            // ZPW2Q is cleared right after UpdateStatus, so the update is not
                            // repeated while the flag stays false.
                            if (metadataWriter.ZPW2Q)
                            {
                                UpdateStatus(ExportConfig.GetFullUrl(), metadataWriter.bwt);

                                metadataWriter.ZPW2Q = false;
                            }

                            // Must run before the loop, which reads the pu values it stores in
                            // settingsTable.
                            ApplyDisplayFormats(list, includeHtmTags, fieldList, options);

                            #region fields

                            // Fields are written in columnMappings.bwq order, the same order
                            // ApplyDisplayFormats walked.
                            foreach (RemoteSiteModel.FieldMapping field in columnMappings.bwq)
                            {
                                try
                                {
                                    currentField = field.BYp5WZ();

                                    // Every mapped field writes exactly one cell, even if empty,
                                    // so columns stay aligned with the header. WriteCellValue
                                    // writes an empty cell when it fails.
                                    if (settingsTable.ContainsKey(field.GetInternalName()))
                                    {
                                        ColumnEntry fieldSetting = (ColumnEntry)settingsTable[field.GetInternalName()];

                                        // Each non-null pu goes through WriteCellValue and its
                                        // text is added to startTemp.
                                        if (fieldSetting.pu != null)
                                        {
                                            WriteCellValue(fieldSetting, field, rawItem);

                                            startTemp.Append(fieldSetting.pu.ToString());
                                        }
                                        else if (string.Equals(fieldSetting.V5SPPZ, ExportStrings.ContentTypeId, StringComparison.InvariantCultureIgnoreCase) || string.Equals(fieldSetting.V5SPPZ, ExportStrings.ContentTypeIdAlt, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // A null content type id falls back to the
                                            // ContentTypeText entry, written through this field's
                                            // mapping.
                                            ColumnEntry fieldSetting1 = (ColumnEntry)settingsTable[ExportStrings.ContentTypeText];

                                            if (fieldSetting1.pu != null)
                                            {
                                                WriteCellValue(fieldSetting1, field, rawItem);

                                                startTemp.Append(fieldSetting1.pu.ToString());
                                            }
                                            else
                                            {
                                                metadataWriter.ButXn(string.Empty, false);
                                            }
                                        }
                                        else if (field.OHLkV() && fieldSetting.pu == null)
                                        {
                                            // For an OHLkV field with no value, EmptyMultiValue is
                                            // set on the local entry and written, and its length
                                            // counts toward the result.
                                            fieldSetting.pu = ExportStrings.EmptyMultiValue;

                                            WriteCellValue(fieldSetting, field, rawItem);

                                            startTemp.Append(fieldSetting.pu.ToString());
                                        }
                                        else
                                        {
                                            // Anything else gets an empty string, as does a field
                                            // with no settingsTable entry.
                                            metadataWriter.ButXn(string.Empty, false);
                                        }
                                    }
                                    else
                                    {
                                        metadataWriter.ButXn(string.Empty, false);
                                    }
                                }
                                catch (Exception exf)
                                {
                                    // A failing field is only logged and the loop moves on.
                                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.VersionHistoryLogCategory, ExportStrings.ExceptionProcessingFields, exf.Message);
                                }
                            }
                            #endregion

                            // For XLSX with physical files, when ExportConfig's
                            // __n44743630dc4ac83e8f128480() is not 1, each ';'-separated part of
                            // customValues goes to ButXn with true after the field values.
                            if (ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XLSX && ExportConfig.__n44743630dc4ac83e8f128480() != 1 && ExportSettings.FileOptions.ExportPhysicalFile)
                            {
                                foreach (string fileValue in customValues.Split(';'))
                                {
                                    metadataWriter.ButXn(fileValue, true);
                                }
                            }

                            currentField = string.Empty;

                            // The item is saved, counted in processedCount and marked with
                            // resultIndex 1 only after every field has been passed to the writer.
                            metadataWriter.SaveMetadata();

                            resultIndex = 1;

                            processedCount++;

                            if (!string.IsNullOrEmpty(WinLogTemp.ToString()))
                            {
                                // Leading '.' characters are trimmed from the collected text.
                                ExceptionString = WinLogTemp.ToString().TrimStart(new char[] { '.' });
                            }

                            // ProcessCompleted is set when there is error text, physical files are
                            // not exported, or ExportConfig's method is not 1; otherwise
                            // lastResponse is left as it was.
                            if (!string.IsNullOrEmpty(ExceptionString) || !ExportSettings.FileOptions.ExportPhysicalFile || ExportConfig.__n44743630dc4ac83e8f128480() != 1)
                            {
                                lastResponse = ExportStrings.ProcessCompleted;
                            }
                            // Example: two written fields with pu texts "abc" and "12" give counts
                            // 5.
                            counts = startTemp.Length;
                        }
                        else
                        {
                            // A writer that reports failure after setup fails the item with
                            // InvalidExportTargetLocation.
                            resultIndex = -1;

                            statusMessage = ExportStrings.InvalidExportTargetLocation;

                            lastResponse = ExportStrings.ProcessTerminated;
                        }
                    }
                    else
                    {
                        resultIndex = -1;

                        statusMessage = ExportStrings.InvalidExportTargetLocation;

                        lastResponse = ExportStrings.ProcessTerminated;
                    }

                }
                catch (Exception exable)
                {
                    // counts stays 0 here, since it is set only as the last step of a successful
                    // save.
                    resultIndex = -1;

                    lastResponse = ExportStrings.ProcessTerminated;

                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.VersionHistoryLogCategory, ExportStrings.ItemVersionHistoryExportException, exable);
                }

                #endregion Others

                return counts;

            }
            catch (Exception exxx)
            {
                // Only errors outside the inner try reach here, such as in the permission columns;
                // counts is then still 0.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExceptionText, ExportStrings.ItemVersionHistoryExportException, exxx);
            }
            finally
            {
                // Runs after both returns below the writer setup. Any statusMessage, including
                // field errors from ApplyDisplayFormats, sets ProcessTerminated even after a
                // successful save and is appended to ExceptionString behind WithVersion.
                if (statusMessage != string.Empty)
                {
                    lastResponse = ExportStrings.ProcessTerminated;

                    ExceptionString = AppendPathSegment(ExceptionString, ExportStrings.WithVersion + statusMessage);
                }
            }

            return counts;
        }
        #endregion
    }
}
