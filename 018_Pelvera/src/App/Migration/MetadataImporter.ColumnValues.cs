/*
 * Turns the column values of a document, list item or page into formatted metadata text and writes
 * them onto the export object. ExportRowValues walks the schema columns of a data row, and
 * ExportColumns walks the mapped site columns of a document. Both pass each value through one of
 * three FormatFieldValue overloads, chosen by the target type, and collect the non-empty results
 * as text. ResolveMappedValue lets a column mapping template replace a value, and
 * DispatchFieldValue picks an overload by runtime type. SiteSettings date kind and date patterns
 * are switched for the length of a run and restored in finally blocks, so these methods depend on
 * that shared state being set and reset in this order.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using AuthModels;
using Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region ' Private Method(s) / Function(s) '

        /// <summary>
        /// Builds the metadata text for one data row against an ExportItem. Columns come from
        /// ViewCollection.ColumnSchemaCollection and the object-identity columns are skipped.
        /// Lookup values are converted, and each remaining value is formatted and appended to the
        /// builder by FormatLookUpColumnValue, which may also set isRemoveFileNameColumn. Returns
        /// the collected text, or an empty string when nothing was appended or the outer loop
        /// fails.
        /// </summary>
        private string ExportRowValues(ExportItem exportItem, DataRow row, out bool isRemoveFileNameColumn)
        {
            StringBuilder tagsFilsDetailsXml = new StringBuilder();
            // The out parameter must be assigned before any return path; it stays false unless
            // FormatLookUpColumnValue sets it for some column.
            isRemoveFileNameColumn = false;
            try
            {
                // Row values are handled with Local date kind. The finally block puts the kind
                // back to Utc on every exit path, including exceptions and the early empty return,
                // so later work that reads SiteSettings is not left in Local mode.
                SiteSettings.SetWorkingKind(DateTimeKind.Local);

                foreach (ColumnDefinition columnSchemaEntry in ViewCollection.ColumnSchemaCollection.Keys)
                {
                    // A failure on one column is logged and the loop moves on, so one bad value
                    // does not drop the rest of the row.
                    try
                    {
                        DataColumn documentPropDataColumn = ViewCollection.ColumnSchemaCollection[columnSchemaEntry];

                        #region " Ignore Object Tags "

                        // Skips a null schema entry and the columns that describe the object
                        // itself rather than its metadata: id, url, type, library id, list title,
                        // content type name and author, compared by display name ignoring case.
                        // The null test comes first in the OR chain, so DisplayName is not read on
                        // a null entry.
                        if (columnSchemaEntry == null || string.Compare(Strings.ObjectIdColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(Strings.ObjectUrlColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(Strings.ObjectTypeColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(Strings.LibraryIdColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(Strings.ListTitleColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(Strings.ContentTypeNameColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(Strings.AuthorColumn(),
                            columnSchemaEntry.DisplayName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        #endregion " Ignore Object Tags "

                        // The row is indexed by its DataColumn. A database null prints as an empty
                        // string, so missing cells reach the formatters as an empty string rather
                        // than null.
                        string tagValue = row[documentPropDataColumn].ToString();

                        #region " Converting LookUp Column Data "

                        // These are declared inside the loop, so values from the previous column
                        // never carry over into the ref parameters used below.
                        string exportedValue = string.Empty;
                        string columnValue = string.Empty;
                        string defaultValueID = string.Empty;

                        // Lookup and multi-lookup columns are matched ignoring case. ConvertLookUp
                        // rewrites the raw cell and may fill defaultValueID through its ref
                        // parameter.
                        if (string.Equals(columnSchemaEntry.DataType,
                            Strings.LookUpColumnType(), StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(columnSchemaEntry.DataType,
                            Strings.MultiLookUpColumnType(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            tagValue = ConvertLookUp(tagValue, columnSchemaEntry, ref defaultValueID);
                        }

                        #endregion " Converting LookUp Column Data "

                        #region '' Assign Value '

                        string assignedValue;

                        // AssignValue produces the first candidate text and fills exportedValue
                        // and columnValue through refs. The last argument is false in every
                        // AssignValue call in this file.
                        assignedValue = columnSchemaEntry.AssignValue(tagValue,
                            ref exportedValue, ref columnValue, false);

                        #endregion '' Assign Value ''

                        // Formats the same value through the ExportItem overload in LookUp mode,
                        // so a date column gets a Local date format there. Its out result
                        // overwrites exportedValue, and its returned text is merged with the
                        // earlier one on the next step.
                        string defaultValue = FormatFieldValue(exportItem,
                            columnSchemaEntry, tagValue, out exportedValue,
                            MetadataImporter.AssignMetadataFrom.LookUp);

                        // ConcatDefaultLookUpColumnValue merges the AssignValue result with the
                        // FormatFieldValue result before FormatLookUpColumnValue writes into
                        // tagsFilsDetailsXml.
                        assignedValue = ConcatDefaultLookUpColumnValue(assignedValue, defaultValue);

                        FormatLookUpColumnValue(columnSchemaEntry, tagValue,
                                                        exportedValue, assignedValue,
                                                        tagsFilsDetailsXml, ref isRemoveFileNameColumn);
                    }
                    catch (Exception ex)
                    {
                        // Only the exception message is logged, and the column is left out of the
                        // row text.
                        ExportLogger.GetInstance().WriteToLog(Strings.CommonCategory(), Strings.RowValueError(), ex.Message);
                    }
                }

                // Callers can test for string.Empty to learn that no column produced output.
                if (tagsFilsDetailsXml.Length == 0)
                    return string.Empty;

                return tagsFilsDetailsXml.ToString();
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.CommonCategory(), Strings.RowExportError(), ex.Message);
            }
            finally
            {
                SiteSettings.SetWorkingKind(DateTimeKind.Utc);
            }
            // Reached only after the outer catch has logged an error; the finally block has
            // already reset the date kind.
            return string.Empty;
        }

        /// <summary>
        /// Routes a field value to the FormatFieldValue overload that matches the exact runtime
        /// type of file, always in SharePoint mode. Types are compared with Equals on GetType, so a
        /// subclass of DocumentFile, ExportItem or FileItem matches no branch and columnValue stays
        /// null. The overload's returned text is discarded; only columnValue reaches the caller. A
        /// null file throws on GetType, and the catch logs it.
        /// </summary>
        private void DispatchFieldValue(PermissionTarget file, ColumnDefinition column,
                                                            string tagValue, out string columnValue)
        {
            // Assigned first, so the out parameter has a value even when no branch runs or an
            // exception is caught.
            columnValue = null;

            MetadataImporter.AssignMetadataFrom valueAssignType = MetadataImporter.AssignMetadataFrom.SharePoint;

            try
            {
                if (typeof(DocumentFile).Equals(file.GetType()))
                {
                    DocumentFile tempDocumentFile = null;
                    tempDocumentFile = file as DocumentFile;
                    FormatFieldValue(tempDocumentFile, column, tagValue,
                                                            out columnValue, valueAssignType);
                    tempDocumentFile = null;
                }
                else if (typeof(ExportItem).Equals(file.GetType()))
                {
                    ExportItem tempExportItem = null;
                    tempExportItem = file as ExportItem;
                    FormatFieldValue(tempExportItem, column, tagValue,
                                                                out columnValue, valueAssignType);
                    tempExportItem = null;
                }
                else if (typeof(FileItem).Equals(file.GetType()))
                {
                    FileItem tempFileItem = null;
                    tempFileItem = file as FileItem;
                    FormatFieldValue(tempFileItem, column, tagValue,
                                                                out columnValue, valueAssignType);
                    tempFileItem = null;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.FieldCategory(), Strings.DispatchFieldError(), ex.Message);
            }
        }

        /// <summary>
        /// Formats one column value for a document file and writes it into the file's metadata.
        /// User columns either pass the value through in SharePoint mode or resolve names. Other
        /// columns get person fallbacks, percentage scaling, date and number localisation, and then
        /// AssignValue. Returns the assign text, or the exception message if anything throws.
        /// </summary>
        private string FormatFieldValue(DocumentFile fileEntry,
            ColumnDefinition columnSchema, string tagValue,
            out string columnValue, MetadataImporter.AssignMetadataFrom assigningType)
        {
            string exportedValue = string.Empty;
            string assignValue = string.Empty;
            columnValue = string.Empty;

            try
            {
                // BDC columns are resolved by ResolveSecondaryBdcFields, and hyperlink or
                // document-link columns by ResolveFieldValue. Both return the assign text and
                // columnValue, and neither path writes metadata or sets a date format in this
                // method.
                if (columnSchema.DataType == Strings.BdcFieldType())
                {
                    assignValue = ResolveSecondaryBdcFields(fileEntry, columnSchema,
                                                                tagValue, out columnValue);
                }
                else if (columnSchema.DataType == Strings.HyperLinkColumnType() ||
                    columnSchema.DataType == Strings.DocumentLinkColumnType())
                {
                    assignValue = ResolveFieldValue(fileEntry, columnSchema,
                                                                tagValue, out columnValue);
                }
                else
                {
                    // In SharePoint mode a user column keeps the raw value as columnValue.
                    // Otherwise ResolveTargetNames supplies both the assign text and columnValue,
                    // and the replacement pattern is appended only when a name was resolved. In
                    // both cases exportedValue is the tag prefix followed by columnValue, so an
                    // empty columnValue still yields the bare prefix.
                    if (columnSchema.DataType == Strings.UserColumnType())
                    {
                        if (assigningType == MetadataImporter.AssignMetadataFrom.SharePoint)
                        {
                            columnValue = tagValue;
                        }
                        else
                        {
                            assignValue = ResolveTargetNames(tagValue, out columnValue);

                            if (!string.IsNullOrEmpty(assignValue))
                            {
                                assignValue += Strings.UserColumnReplacementPattern();
                            }
                        }

                        exportedValue = Strings.TagPrefix() + columnValue;
                    }
                    else
                    {
                        // Set when the value came from ioUserIDs; it turns on the member-locale
                        // date handling further down.
                        bool isFillingMetadataUserFromContribute = false;

                        // Fallbacks apply only to an empty value on a person column, identified by
                        // IsPerson or by the filter's UserColumns list. An entry in ioUserIDs
                        // takes precedence over the column's UserEMail.
                        if (string.Empty == tagValue)
                        {
                            if ((columnSchema.IsPerson || (ioMetadataFilter != null &&
                                    ioMetadataFilter.UserColumns.Contains(columnSchema.InternalName))))
                            {
                                if (ioUserIDs != null && ioUserIDs.ContainsKey(columnSchema.InternalName))
                                {
                                    isFillingMetadataUserFromContribute = true;
                                    tagValue = ioUserIDs[columnSchema.InternalName];
                                }
                                else if (columnSchema.UserEMail != string.Empty)
                                {
                                    tagValue = columnSchema.UserEMail;
                                }

                                // When no fallback supplied a value, the column is excluded and
                                // its Id is recorded in ioMetadataExceptions. The skip is logged
                                // with the file name and column display name, and the value still
                                // goes through the steps below.
                                if (string.IsNullOrEmpty(tagValue))
                                {
                                    columnSchema.IncludeColumn(false);
                                    ioMetadataExceptions.Add(columnSchema.Id.ToString());
                                    ExportLogger.GetInstance().WriteToLog(Strings.MetadataExceptionTable(),
                                        Strings.LogInfo(), Strings.FileSkippedMessage(),
                                        fileEntry.Name, columnSchema.DisplayName);
                                }
                            }
                        }

                        #region " Assign Exchange Rate As Percentage "

                        // Percentage columns read from SharePoint hold fractions and are scaled by
                        // 100 using invariant culture, so "0.25" becomes "25". An unparsable value
                        // is left as it was. Unlike the list item overload, this check does not
                        // require a Number data type.
                        if (assigningType == MetadataImporter.AssignMetadataFrom.SharePoint &&
                            columnSchema.IsPercentage && !string.IsNullOrEmpty(tagValue))
                        {
                            double tagValueToDoubleValue = 0d;
                            if (double.TryParse(tagValue, NumberStyles.Any,
                                CultureInfo.InvariantCulture, out tagValueToDoubleValue))
                            {
                                tagValueToDoubleValue = tagValueToDoubleValue * 100;
                                tagValue = tagValueToDoubleValue.ToString(CultureInfo.InvariantCulture);
                            }
                        }

                        #endregion " Assign Exchange Rate As Percentage "

                        // Values filled from ioUserIDs are re-read in the member's locale. The
                        // empty-date marker clears the value. Any other date is converted by
                        // DateConverter using the member's locale culture and printed back in that
                        // culture's format. Errors are logged, and the value goes on unchanged to
                        // the generic steps below.
                        if (isFillingMetadataUserFromContribute)
                        {
                            try
                            {
                                string userDataType = columnSchema.DataType;

                                if (userDataType == Strings.UrlColumnType())
                                {
                                    fileEntry.SetMetadataUserIDQueryType(columnSchema.InternalName);
                                }
                                else if (userDataType == Strings.DateTimeColumnType() ||
                                    userDataType == Strings.DateColumnType() ||
                                    userDataType == Strings.TimeColumnType())
                                {
                                    if (tagValue != string.Empty)
                                    {
                                        if (tagValue.Equals(Strings.EmptyDateValue(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            tagValue = string.Empty;
                                        }
                                        else
                                        {
                                            CultureInfo memberCulture = new CultureInfo(fileEntry.GetMemberInfo().GetLocaleId(), false);
                                            DateTime memberDate = DateConverter.BypassConversionToDate(tagValue, memberCulture);
                                            tagValue = memberDate.ToString(memberCulture.DateTimeFormat);
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ExportLogger.GetInstance().WriteToLog(Strings.MetadataExceptionTable(),
                                    Strings.LogInfo(), Strings.ForColumnMessage(), ex.Message, tagValue);
                            }
                        }

                        string dataType = columnSchema.DataType;

                        // Url columns set the user-id query type on the file. Date, datetime and
                        // time values are parsed in the source locale and rewritten in invariant
                        // form; under a German source locale, "31.12.2020" becomes "12/31/2020
                        // 00:00:00". If parsing fails the value passes on unchanged. TryParse
                        // always overwrites the initial DateTime.Now.
                        if (dataType == Strings.UrlColumnType())
                        {
                            fileEntry.SetMetadataUserIDQueryType(columnSchema.InternalName);
                        }
                        else if (dataType == Strings.DateTimeColumnType() ||
                            dataType == Strings.DateColumnType() ||
                            dataType == Strings.TimeColumnType())
                        {
                            DateTime DateTimeResult = DateTime.Now;
                            if (DateTime.TryParse(tagValue, new CultureInfo(FieldMappingSource.GetLocaleId()),
                                DateTimeStyles.None, out DateTimeResult))
                            {
                                tagValue = DateTimeResult.ToString(CultureInfo.InvariantCulture.DateTimeFormat);
                            }
                        }

                        // A tag-type value must split into at least two non-empty parts on the
                        // value separator, and only the first two are kept. The source decimal
                        // symbol in the first part is replaced with the file's; with "." and ","
                        // the part "12.5" becomes "12,5". The two parts are then rejoined with the
                        // value joiner.
                        if (string.Equals(columnSchema.InternalName, Strings.TagTypeColumn(),
                                StringComparison.InvariantCultureIgnoreCase) && tagValue != string.Empty)
                        {
                            string[] tagParts = tagValue.Split(new string[] { Strings.ValueSeparator() },
                                StringSplitOptions.RemoveEmptyEntries);
                            string secondPart = tagParts[1];
                            string firstPart = tagParts[0];
                            tagValue = firstPart.Replace(FieldMappingSource.GetSettings().GetDecimalSymbol(),
                                fileEntry.GetSettings().GetDecimalSymbol()) + Strings.ValueJoiner() + secondPart;
                        }

                        // Grouped-number values get the source group symbol replaced with the
                        // file's group symbol, in the same way decimal symbols are handled above.
                        if (string.Equals(columnSchema.InternalName, Strings.GroupedNumberColumn(),
                                StringComparison.InvariantCultureIgnoreCase))
                        {
                            tagValue = tagValue.Replace(FieldMappingSource.GetSettings().GetGroupSymbol(),
                                fileEntry.GetSettings().GetGroupSymbol());
                        }

                        // Here AssignValue receives columnValue before exportedValue;
                        // exportedValue is what WriteMetadata stores below.
                        assignValue = columnSchema.AssignValue(tagValue, ref columnValue,
                                                                            ref exportedValue, false);
                    }

                    // This step runs for user and non-user columns alike. Url columns set the
                    // query type again, and date columns get a Local format when the value came
                    // from a lookup and a Utc format otherwise.
                    string formatDataType = columnSchema.DataType;

                    if (formatDataType == Strings.UrlColumnType())
                    {
                        fileEntry.SetMetadataUserIDQueryType(columnSchema.InternalName);
                    }
                    else if (formatDataType == Strings.DateTimeColumnType() ||
                        formatDataType == Strings.DateColumnType() ||
                        formatDataType == Strings.TimeColumnType())
                    {
                        if (assigningType == MetadataImporter.AssignMetadataFrom.LookUp)
                        {
                            fileEntry.SetDateFormat(columnSchema.InternalName,
                                DateTimeKind.Local);
                        }
                        else
                        {
                            fileEntry.SetDateFormat(columnSchema.InternalName,
                                DateTimeKind.Utc);
                        }
                    }

                    // Exchange-rate, tag-type and document-tags columns are written only when the
                    // configuration exports selected SharePoint columns. Attachment columns are
                    // never written. Every other column stores exportedValue under its internal
                    // name.
                    bool IsWriteExchangeRateAsPerc = true;

                    if (string.Equals(columnSchema.InternalName,
                            Strings.ExchangeRateColumn(), StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(columnSchema.InternalName,
                            Strings.TagTypeColumn(), StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(columnSchema.InternalName,
                            Strings.DocumentTagsColumn(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (ExportConfig.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportSelected)
                        {
                            IsWriteExchangeRateAsPerc = false;
                        }
                    }

                    if (!string.Equals(columnSchema.DataType, Strings.AttachmentsColumnType(),
                            StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (IsWriteExchangeRateAsPerc)
                        {
                            fileEntry.WriteMetadata(columnSchema.InternalName, exportedValue);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception message becomes the returned assign text, so a caller that appends
                // non-empty results carries the message as output; it is also logged.
                assignValue = ex.Message;
                ExportLogger.GetInstance().WriteToLog(Strings.FieldCategory(), Strings.DocumentFieldError(), ex.Message);
            }
            return (assignValue);
        }

        /// <summary>
        /// Formats one column value for a list item and writes it. The branching matches the
        /// document overload but has no person fallbacks and no tag-type or grouped-number
        /// rewriting. The date kind is set only inside the date branch. Which value is written
        /// depends on SiteSettings.GetColumnValueMode.
        /// </summary>
        private string FormatFieldValue(ExportItem listItemEntry, ColumnDefinition columnSchema,
                                        string tagValue, out string columnValue, MetadataImporter.AssignMetadataFrom assigningType)
        {
            string exportedValue = string.Empty;
            string assignValue = string.Empty;
            columnValue = string.Empty;

            try
            {
                if (columnSchema.DataType == Strings.BdcFieldType())
                {
                    assignValue = ResolveSecondaryBdcFields(listItemEntry, columnSchema,
                                                                tagValue, out columnValue);
                }
                else if (columnSchema.DataType == Strings.HyperLinkColumnType() ||
                    columnSchema.DataType == Strings.DocumentLinkColumnType())
                {
                    assignValue = ResolveFieldValue(listItemEntry, columnSchema,
                                                                tagValue, out columnValue);
                }
                else
                {
                    if (columnSchema.DataType == Strings.UserColumnType())
                    {
                        if (assigningType == MetadataImporter.AssignMetadataFrom.SharePoint)
                        {
                            columnValue = tagValue;
                        }
                        else
                        {
                            assignValue = ResolveTargetNames(tagValue, out columnValue);

                            if (!string.IsNullOrEmpty(assignValue))
                            {
                                assignValue += Strings.UserColumnReplacementPattern();
                            }
                        }

                        exportedValue = Strings.TagPrefix() + columnValue;
                    }
                    else
                    {
                        string dataType = columnSchema.DataType;

                        // For Url columns the query type is keyed by DisplayName here, while the
                        // other overloads use InternalName.
                        if (dataType == Strings.UrlColumnType())
                        {
                            listItemEntry.SetMetadataUserIDQueryType(columnSchema.DisplayName);
                        }
                        else if (dataType == Strings.DateTimeColumnType() ||
                            dataType == Strings.DateColumnType() ||
                            dataType == Strings.TimeColumnType())
                        {
                            // Date values are parsed in the source locale and rewritten in
                            // invariant form. The date kind then follows the caller's mode: Local
                            // for LookUp, as ExportRowValues uses, and Utc otherwise.
                            DateTime DateTimeResult = DateTime.Now;
                            if (DateTime.TryParse(tagValue, new CultureInfo(FieldMappingSource.GetLocaleId()),
                                DateTimeStyles.None, out DateTimeResult))
                            {
                                tagValue = DateTimeResult.ToString(CultureInfo.InvariantCulture.DateTimeFormat);
                            }

                            if (assigningType == MetadataImporter.AssignMetadataFrom.LookUp)
                            {
                                listItemEntry.SetDateFormat(columnSchema.InternalName,
                                    DateTimeKind.Local);
                            }
                            else
                            {
                                listItemEntry.SetDateFormat(columnSchema.InternalName,
                                    DateTimeKind.Utc);
                            }
                        }
                        else if (dataType == Strings.NumberColumnType())
                        {
                            if (assigningType == MetadataImporter.AssignMetadataFrom.SharePoint
                                && columnSchema.IsPercentage && !string.IsNullOrEmpty(tagValue))
                            {
                                double tagValueToDoubleValue = 0d;
                                if (double.TryParse(tagValue, NumberStyles.Any,
                                    CultureInfo.InvariantCulture, out tagValueToDoubleValue))
                                {
                                    tagValueToDoubleValue = tagValueToDoubleValue * 100;
                                    tagValue = tagValueToDoubleValue.ToString(CultureInfo.InvariantCulture);
                                }
                            }
                        }

                        assignValue = columnSchema.AssignValue(tagValue, ref columnValue,
                                                                                ref exportedValue, false);
                    }

                    // Attachment columns and the exchange-rate, tag-type and document-tags columns
                    // are never written for list items, whatever the configuration. Column value
                    // mode 1 stores exportedValue; any other mode stores columnValue.
                    if (!string.Equals(columnSchema.DataType, Strings.AttachmentsColumnType(),
                            StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(columnSchema.InternalName,
                            Strings.ExchangeRateColumn(), StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(columnSchema.InternalName,
                            Strings.TagTypeColumn(), StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(columnSchema.InternalName,
                            Strings.DocumentTagsColumn(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (SiteSettings.GetColumnValueMode() == 1)
                        {
                            listItemEntry.WriteMetadata(columnSchema.InternalName, exportedValue);
                        }
                        else
                        {
                            listItemEntry.WriteMetadata(columnSchema.InternalName, columnValue);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                assignValue = ex.Message;
                ExportLogger.GetInstance().WriteToLog(Strings.FieldCategory(), Strings.ItemFieldError(), ex.Message);
            }
            return (assignValue);
        }

        /// <summary>
        /// Formats one column value for a page entry and writes it keyed by the column definition.
        /// A BDC column also sets ioIsBdcColumnFound. Only DateTime columns are trimmed and
        /// reformatted here; Date and Time columns go through the generic branch. A
        /// unique-permissions column, on settings without unique permissions, also records the
        /// current item path.
        /// </summary>
        private string FormatFieldValue(FileItem wikiPageEntry, ColumnDefinition fieldSchemaEntry,
                                        string tagValue, out string columnValue, MetadataImporter.AssignMetadataFrom assigningType)
        {
            string exportedValue = string.Empty;
            string assignValue = string.Empty;
            bool IsWriteExchangeRateAsPerc = true;
            columnValue = string.Empty;

            try
            {
                if (fieldSchemaEntry.DataType == Strings.BdcFieldType())
                {
                    ioIsBdcColumnFound = true;
                    assignValue = ResolveSecondaryBdcFields(wikiPageEntry, fieldSchemaEntry,
                                                                                tagValue, out columnValue);
                }
                else if (fieldSchemaEntry.DataType == Strings.HyperLinkColumnType() ||
                    fieldSchemaEntry.DataType == Strings.DocumentLinkColumnType())
                {
                    assignValue = ResolveFieldValue(wikiPageEntry, fieldSchemaEntry,
                                                                                tagValue, out columnValue);
                }
                else
                {
                    if (fieldSchemaEntry.DataType == Strings.UserColumnType())
                    {
                        if (assigningType == MetadataImporter.AssignMetadataFrom.SharePoint)
                        {
                            columnValue = tagValue;
                        }
                        else
                        {
                            assignValue = ResolveTargetNames(tagValue, out columnValue);

                            if (!string.IsNullOrEmpty(assignValue))
                            {
                                assignValue += Strings.UserColumnReplacementPattern();
                            }
                        }

                        exportedValue = Strings.TagPrefix() + columnValue;
                    }
                    else if (fieldSchemaEntry.DataType == Strings.DateTimeColumnType())
                    {
                        // An empty DateTime value skips AssignValue entirely, so columnValue and
                        // exportedValue stay empty and an empty columnValue is written below.
                        if (!string.IsNullOrEmpty(tagValue))
                        {
                            // A value containing the CommaSpace token is cut at the last
                            // occurrence of that token. It is then trimmed, as is any value ending
                            // in the Space token, before being parsed in the source locale and
                            // rewritten in invariant form.
                            if (tagValue.Contains(Strings.CommaSpace())
                                || tagValue.EndsWith(Strings.Space()))
                            {
                                if (tagValue.Contains(Strings.CommaSpace()))
                                {
                                    tagValue = tagValue.Substring(0,
                                                    tagValue.LastIndexOf(Strings.CommaSpace()));
                                }

                                tagValue = tagValue.Trim();
                            }

                            DateTime DateTimeResult = DateTime.Now;
                            if (DateTime.TryParse(tagValue, new CultureInfo(FieldMappingSource.GetLocaleId()),
                                DateTimeStyles.None, out DateTimeResult))
                            {
                                tagValue = DateTimeResult.ToString(CultureInfo.InvariantCulture.DateTimeFormat);
                            }

                            assignValue = fieldSchemaEntry.AssignValue(tagValue,
                                ref columnValue, ref exportedValue, false);
                        }
                    }
                    else
                    {
                        // Percentage scaling requires a Number column in SharePoint mode with a
                        // non-empty value, the same rule the list item overload uses.
                        if (fieldSchemaEntry.DataType == Strings.NumberColumnType()
                           && assigningType == MetadataImporter.AssignMetadataFrom.SharePoint
                           && fieldSchemaEntry.IsPercentage && !string.IsNullOrEmpty(tagValue))
                        {
                            double tagValueToDoubleValue = 0d;
                            if (double.TryParse(tagValue, NumberStyles.Any,
                                CultureInfo.InvariantCulture, out tagValueToDoubleValue))
                            {
                                tagValueToDoubleValue = tagValueToDoubleValue * 100;
                                tagValue = tagValueToDoubleValue.ToString(CultureInfo.InvariantCulture);
                            }
                        }

                        assignValue = fieldSchemaEntry.AssignValue(tagValue,
                            ref columnValue, ref exportedValue, false);
                    }

                    // Taxonomy CSV and hidden taxonomy values return no assign text, so callers
                    // that skip empty results drop them. The metadata write below still happens.
                    if (fieldSchemaEntry.IsCSVTaxonomyColumnValue ||
                        fieldSchemaEntry.IsHiddenTaxonomyColumnValue)
                    {
                        assignValue = string.Empty;
                    }

                    // Computed columns get no date format and are never written. Other columns
                    // follow the same date-kind rule as the other overloads. Every column except
                    // attachments and the three special columns is then written with columnValue.
                    if (IsWriteExchangeRateAsPerc && !string.Equals(fieldSchemaEntry.DataType,
                            Strings.ComputedColumnType(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        string dataType = fieldSchemaEntry.DataType;

                        if (dataType == Strings.UrlColumnType())
                        {
                            wikiPageEntry.SetMetadataUserIDQueryType(fieldSchemaEntry.InternalName);
                        }
                        else if (dataType == Strings.DateTimeColumnType() ||
                            dataType == Strings.DateColumnType() ||
                            dataType == Strings.TimeColumnType())
                        {
                            if (assigningType == MetadataImporter.AssignMetadataFrom.LookUp)
                            {
                                wikiPageEntry.SetDateFormat(fieldSchemaEntry.InternalName,
                                    DateTimeKind.Local);
                            }
                            else
                            {
                                wikiPageEntry.SetDateFormat(fieldSchemaEntry.InternalName,
                                    DateTimeKind.Utc);
                            }
                        }

                        if (!string.Equals(fieldSchemaEntry.DataType,
                                Strings.AttachmentsColumnType(), StringComparison.InvariantCultureIgnoreCase) &&
                            !string.Equals(fieldSchemaEntry.InternalName,
                                Strings.ExchangeRateColumn(), StringComparison.InvariantCultureIgnoreCase) &&
                            !string.Equals(fieldSchemaEntry.InternalName,
                                Strings.TagTypeColumn(), StringComparison.InvariantCultureIgnoreCase) &&
                            !string.Equals(fieldSchemaEntry.InternalName,
                                Strings.DocumentTagsColumn(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            wikiPageEntry.WriteMetadata(fieldSchemaEntry, columnValue);
                        }
                    }

                    // When the column settings report no unique permissions and this is the
                    // unique-permissions column, the current item path is written under the
                    // full-path key and kept in itemFullPath.
                    if (!fieldSchemaEntry.GetSettings().HasUniquePermissions() &&
                        fieldSchemaEntry.InternalName == Strings.UniquePermissionsColumn())
                    {
                        wikiPageEntry.WriteMetadata(Strings.ItemFullPathKey(), ioCurrentItemPath);
                        itemFullPath = ioCurrentItemPath;
                    }
                }
            }
            catch (Exception ex)
            {
                assignValue = ex.Message;
                ExportLogger.GetInstance().WriteToLog(Strings.FieldCategory(), Strings.FileFieldError(), ex.Message);
            }
            return (assignValue);
        }

        /// <summary>
        /// Builds the mapped site-column text for one document by formatting the default value of
        /// each mapped column. It runs only when the configuration is not Unmapped. Each value may
        /// add new choices to ViewCollection.ChoiceValues and may be replaced by a mapping-template
        /// value before it is appended.
        /// </summary>
        private string ExportColumns(DocumentFile fileEntry, ref bool isChanged)
        {
            StringBuilder stringBuilder = new StringBuilder();

            try
            {
                if (ExportConfig.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.Unmapped)
                {
                    CultureInfo culture = new CultureInfo(FieldMappingSource.GetLocaleId(), false);

                    // Invariant short-date and long-time patterns apply while values are
                    // formatted. The finally block restores the lookup formats and the metadata
                    // user-id query type from ExportConfig on every exit.
                    SiteSettings.SetShortDatePattern(CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern);
                    SiteSettings.SetLongTimePattern(CultureInfo.InvariantCulture.DateTimeFormat.LongTimePattern);

                    foreach (ColumnDefinition itemEntry in ViewCollection.SiteColumnMappings.Keys)
                    {
                        ColumnInfo columnInfo = ViewCollection.SiteColumnMappings[itemEntry];
                        bool IsGenerallySelectedColumn = false;

                        // A column already listed in SiteColumnEntries, matched by internal name
                        // ignoring case, counts as generally selected and is skipped here.
                        foreach (ColumnDefinition siteColumnEntry in ViewCollection.SiteColumnEntries)
                        {
                            if (string.Equals(siteColumnEntry.InternalName,
                                                                itemEntry.InternalName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                IsGenerallySelectedColumn = true;
                                break;
                            }
                        }

                        if (!IsGenerallySelectedColumn && itemEntry != null && IsMappedColumn(columnInfo, itemEntry))
                        {
                            // From here on, the ColumnInfo used is the entry in
                            // ioColumnInfoCollection for this internal name, the same entry
                            // IsMappedColumn compared against.
                            columnInfo = ioColumnInfoCollection[itemEntry.InternalName];

                            string columnValue = string.Empty;
                            string tagValue = string.Empty;
                            string assignValue = string.Empty;
                            string defaultValueID = string.Empty;

                            // The column's default value becomes the exported value. Server
                            // versions up to 1 pass it through GetAppendedValue first; later
                            // versions use its plain string. A null default leaves tagValue empty.
                            if (columnInfo.DefaultValue != null)
                            {
                                if ((int)FieldMappingSource.GetSettings().GetServerInfo().GetVersion() <= 1)
                                {
                                    tagValue = itemEntry.GetAppendedValue(columnInfo.DefaultValue.ToString());
                                }
                                else
                                {
                                    tagValue = columnInfo.DefaultValue.ToString();
                                }
                            }

                            if (string.Equals(itemEntry.DataType,
                                    Strings.LookUpColumnType(), StringComparison.InvariantCultureIgnoreCase) ||
                                string.Equals(itemEntry.DataType,
                                    Strings.MultiLookUpColumnType(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                tagValue = ConvertLookUp(tagValue, itemEntry, ref defaultValueID);
                            }

                            // For the Title column, the filter's list title replaces the default
                            // value when a metadata filter is present.
                            if (string.Equals(itemEntry.DisplayName, Strings.TitleColumn(),
                                    StringComparison.InvariantCultureIgnoreCase) && ioMetadataFilter != null)
                            {
                                tagValue = ioMetadataFilter.ListTitle;
                            }

                            // Formatted in SharePoint mode, so percentages are scaled and dates
                            // get a Utc format. The defaultValueID from ConvertLookUp is then
                            // merged into the result.
                            assignValue = FormatFieldValue(fileEntry, itemEntry, tagValue, out columnValue,
                                MetadataImporter.AssignMetadataFrom.SharePoint);
                            assignValue = ConcatDefaultLookUpColumnValue(assignValue, defaultValueID);

                            // Choice and multi-choice values are split, and each new trimmed value
                            // is added to the column's collection in ViewCollection.ChoiceValues.
                            // Values wrapped in the quote token are split by SplitQuoted; others
                            // are split on the choice separator with empty entries dropped.
                            // ContainsValue filters out existing entries. Failures are logged
                            // without stopping the column.
                            try
                            {
                                if (itemEntry.DataType == Strings.MultiChoiceColumnType() ||
                                    itemEntry.DataType == Strings.ChoiceColumnType())
                                {
                                    if (ViewCollection.ChoiceValues.ContainsKey(itemEntry))
                                    {
                                        StringCollection choices = ViewCollection.ChoiceValues[itemEntry];
                                        string[] choiceValues = null;

                                        if (tagValue.StartsWith(Strings.QuoteToken()) && tagValue.EndsWith(Strings.QuoteToken()))
                                        {
                                            choiceValues = TokenEncoder.ValueParser.SplitQuoted(tagValue);
                                        }
                                        else
                                        {
                                            choiceValues = tagValue.Split(new string[] { Strings.ChoiceSeparator() },
                                                StringSplitOptions.RemoveEmptyEntries);
                                        }

                                        foreach (string choiceValue in choiceValues)
                                        {
                                            if (!string.IsNullOrEmpty(choiceValue.Trim()) && !ContainsValue(choices, choiceValue))
                                            {
                                                choices.Add(choiceValue.Trim());
                                            }
                                        }

                                        choiceValues = null;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ExportLogger.GetInstance().WriteToLog(Strings.CommonCategory(), Strings.ChoiceCollectError(), ex.Message);
                            }

                            // With a mapping template, a matching template column replaces the
                            // formatted text even when the result is empty. For a non-lookup
                            // column whose template default is empty, valueMapped is true and the
                            // text is empty, so the column is left out of the output.
                            if (assignValue != string.Empty && columnMappingTemplate != null)
                            {
                                bool valueMapped = false;
                                string mappedValue = string.Empty;
                                ExportLogger.GetInstance().WriteToLog(Strings.CommonCategory(), Strings.MappedValueLookup());
                                mappedValue = ResolveMappedValue(fileEntry, RemoteObjectType.LibraryLibraryDocumentEntries,
                                    itemEntry, itemEntry.DisplayName, out valueMapped);

                                if (valueMapped)
                                {
                                    assignValue = mappedValue;
                                }
                            }

                            // Entries are separated by a blank line. For two values A and B the
                            // text is A, newline, empty line, B, newline.
                            if (assignValue != string.Empty)
                            {
                                if (stringBuilder.Length != 0)
                                {
                                    stringBuilder.AppendLine();
                                }
                                stringBuilder.AppendLine(assignValue);
                            }
                        }
                    }
                }

                if (stringBuilder.Length == 0)
                    return string.Empty;

                return (stringBuilder.ToString());
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.CommonCategory(), Strings.ExportColumnsError(), ex.Message);
            }
            finally
            {
                SiteSettings.SetShortDatePattern(ExportConfig.Lookup.DateFormat);
                SiteSettings.SetLongTimePattern(ExportConfig.Lookup.TimeFormat);
                SiteSettings.SetMetadataUserIDQueryType(ExportConfig.Lookup.MetadataUserIDQueryType);
            }
            // Reached only after the catch has logged an error; any partial text built before the
            // failure is discarded.
            return string.Empty;
        }

        /// <summary>
        /// Looks up a column in the mapping template by name with ColumnMatcher2. On a match it
        /// formats the template's default value through the FormatFieldValue overload chosen by
        /// remoteObjectType, casting clientObject with as. valueMapped is true whenever a template
        /// column matched, even if its default is empty or the object type is not one of the three
        /// handled. The formatted metadata out value is discarded; only the assign text is
        /// returned.
        /// </summary>
        private string ResolveMappedValue(object clientObject,
            RemoteObjectType remoteObjectType,
            ColumnDefinition fieldSchemaEntry,
            string columnName,
            out bool valueMapped)
        {
            string assignedValue;
            ColumnMatcher2 columnMatcher = new ColumnMatcher2();
            columnMatcher.ColumnName = columnName;
            assignedValue = string.Empty;
            valueMapped = false;

            if (columnMappingTemplate != null)
            {
                string metaDataValue = string.Empty;
                // Only the first matching mapping column is used; later columns with a matching
                // name are ignored.
                List<MappingColumns> mappingColumns = columnMappingTemplate.ColumnMapping.columns;
                MappingColumns mappingColumn = mappingColumns.Where(columnMatcher.IsMatch).FirstOrDefault();

                if (mappingColumn != null)
                {
                    valueMapped = true;
                    string defaultValue = mappingColumn.DefaultValue;

                    if (string.Equals(fieldSchemaEntry.DataType,
                            Strings.LookUpColumnType(), StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(fieldSchemaEntry.DataType,
                            Strings.MultiLookUpColumnType(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // For lookup columns, ConvertLookUp rewrites the default value and may
                        // also set assignedValue through its ref parameter. That text is returned
                        // as it is if the converted default comes back empty or the object type is
                        // not handled.
                        defaultValue = ConvertLookUp(defaultValue, fieldSchemaEntry, ref assignedValue);
                    }

                    if (!string.IsNullOrEmpty(defaultValue))
                    {
                        // Every branch formats in SharePoint mode, so the template value is
                        // treated like a value read from SharePoint, with percentage scaling and
                        // Utc dates.
                        if (remoteObjectType == RemoteObjectType.LibraryLibraryDocumentEntries)
                        {
                            assignedValue = FormatFieldValue(clientObject as DocumentFile,
                                fieldSchemaEntry, defaultValue, out metaDataValue,
                                MetadataImporter.AssignMetadataFrom.SharePoint);
                        }
                        else if (remoteObjectType == RemoteObjectType.Lists_SPListItemEntries)
                        {
                            assignedValue = FormatFieldValue(clientObject as ExportItem,
                                fieldSchemaEntry, defaultValue, out metaDataValue,
                                MetadataImporter.AssignMetadataFrom.SharePoint);
                        }
                        else if (remoteObjectType == RemoteObjectType.OneNote_OneNotePageDocumentEntries)
                        {
                            assignedValue = FormatFieldValue(clientObject as FileItem,
                                fieldSchemaEntry, defaultValue, out metaDataValue,
                                MetadataImporter.AssignMetadataFrom.SharePoint);
                        }
                    }
                }
            }
            return assignedValue;
        }

        /// <summary>
        /// A column counts as mapped when the ColumnInfo stored for its internal name in
        /// ioColumnInfoCollection has the same SchemaName as the given ColumnInfo, compared
        /// ignoring case.
        /// </summary>
        private bool IsMappedColumn(ColumnInfo columnInfo, ColumnDefinition fieldSchemaEntry)
        {
            if (string.Equals(ioColumnInfoCollection[fieldSchemaEntry.InternalName].SchemaName,
                    columnInfo.SchemaName, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }

            return false;
        }

        #endregion ' Private Method(s) / Function(s) '
    }
}
