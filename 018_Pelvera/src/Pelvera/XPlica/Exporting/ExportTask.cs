/*
 * Decides whether a SharePoint list, folder, file or list item is selected for export by loading
 * its properties into one shared DataRow and testing a filter expression against that row. When
 * migration rules apply, each of the four validators resets the row defaults, fills newRow through
 * AppendItemData (dates, size, IDs, users, names and URLs) and, for folders, files and items,
 * through the matching Append*Metadata method (one column per field of spSource), then calls
 * ValidateExportRule. ValidateExportRule places that row alone in exportTable and runs
 * DataTable.Select, and the validator combines the outcome with the MigrateIfRuleSatisfied
 * setting. The folder, file and item validators set newRow back to null afterwards, so the next
 * object starts from a new row. CalculateDateRange separately turns a DateRangeEnum choice into
 * start and end dates relative to today.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ProcessManagement;

namespace Pelvera.XPlica.Exporting
{
    public partial class ExportTask : Pelvera.XPlica.TaskBase
    {
        //This function assembles an item's details into a data row that is then linked to a data table.
        private void AppendItemData(
            DateTime createdDate,
            DateTime modifiedDate,
            double itemSize,
            string itemGuid,
            string itemTitle,
            string itemDescription,
            string itemAuthor,
            string itemEditor,
            string createdBy,
            string modifiedBy,
            string listName,
            string siteName,
            bool isListItem,
            string checkOutUser,
            double itemVersion,
            string url,
            string webUrl,
            string serverRelativeUrl,
            string contentType)
        {
            // These locals hold only the calendar date of the local-time conversion. They are read
            // only inside the guarded block below, so the MinValue start is never written to the
            // row.
            DateTime localCreatedDate = DateTime.MinValue;
            DateTime localModifiedDate = DateTime.MinValue;

           

            // When needMetaData is false the method writes nothing, and newRow keeps whatever it
            // held before.
            if (needMetaData)
            {
                try
                {
                    if (exportTable != null)
                    {
                        // The row is created lazily from exportTable's schema. If an earlier
                        // Append call in the same validation already created it, the values below
                        // go into that same row. This is how AppendItemData and the
                        // Append*Metadata methods build one combined row for ValidateExportRule.
                        if (newRow == null)
                        {
                            newRow = exportTable.NewRow();
                        }

                        // ToLocalTime followed by Date drops the time of day after shifting into
                        // the machine's zone. For example, 23:30 UTC becomes the next calendar day
                        // in a zone two hours ahead of UTC, and that later date is what gets
                        // formatted below.
                        localCreatedDate = createdDate.ToLocalTime().Date;
                        localModifiedDate = modifiedDate.ToLocalTime().Date;

                        // Each date is stored twice: once as the current-culture short date string
                        // of the local date, and once as the unconverted DateTime argument. A
                        // filter expression can therefore compare either the text or the full
                        // value.
                        newRow[ExportConstants.BaseInfoList] = localCreatedDate.ToShortDateString();
                        newRow[ExportConstants.BaseInfoCreatedDateTimeString] = createdDate;
                        newRow[ExportConstants.BaseInfoModified] = localModifiedDate.ToShortDateString();
                        newRow[ExportConstants.BaseInfoModifiedDateTimeString] = modifiedDate;
                        // The size passes through CalculateByte before storage. ValidateList
                        // passes 1 here and ValidateFolder passes 0, so only files and items
                        // supply a real size.
                        newRow[ExportConstants.BaseInfoSize] = CalculateByte(itemSize);

                        // Both ID columns are cleared first, and then only one is filled from
                        // itemGuid. With isListItem true the value goes to the list item ID column
                        // and the unique ID column stays empty; with false the reverse happens.
                        // ValidateFolder passes true, while the list, file and item validators
                        // pass false.
                        newRow[ExportConstants.BaseInfoUniqueId] = string.Empty;
                        newRow[ExportConstants.BaseInfoSharePointListItemID] = string.Empty;

                        newRow[ExportConstants.BaseInfoCheckOutUser] = checkOutUser;
                        newRow[ExportConstants.ClassificationVersion] = itemVersion;

                        if (isListItem)
                        {
                            newRow[ExportConstants.BaseInfoSharePointListItemID] = itemGuid;
                        }
                        else
                        {
                            newRow[ExportConstants.BaseInfoUniqueId] = itemGuid;
                        }
                        newRow[ExportConstants.BaseInfoTitle] = itemTitle;

                        // Only the text after the first separator is kept; a value without the
                        // separator goes to the lookup whole. A null modifiedBy throws here, and
                        // the outer catch logs it, leaving the columns set so far in the row.
                        if (modifiedBy.Contains(ExportConstants.Semicolon))
                        {
                            modifiedBy = modifiedBy.Substring(modifiedBy.IndexOf(ExportConstants.Semicolon) + 1);
                        }
                        // The trimmed value is replaced by the display name that the parent web
                        // returns. Whatever comes back is stored, so a failed lookup shows in the
                        // modified-by column.
                        modifiedBy = spSource.ParentWeb.QueryUserDisplayName(modifiedBy, UserNameQueryType.DisplayName);

                        if (createdBy.Contains(ExportConstants.Semicolon))
                        {
                            createdBy = createdBy.Substring(createdBy.IndexOf(ExportConstants.Semicolon) + 1);
                        }
                        // Same trimming and lookup as for modifiedBy. In ValidateList both
                        // arguments come from the root folder's ModifiedBy, so both columns hold
                        // the same name there.
                        createdBy = spSource.ParentWeb.QueryUserDisplayName(createdBy, UserNameQueryType.DisplayName);

                        newRow[ExportConstants.BaseInfoModifiedBy] = modifiedBy;
                        newRow[ExportConstants.BaseInfoCreatedBy] = createdBy;
                        newRow[ExportConstants.BaseInfoDescription] = itemDescription;
                        newRow[ExportConstants.BaseInfoAuthor] = itemAuthor;
                        newRow[ExportConstants.BaseInfoEditor] = itemEditor;
                        newRow[ExportConstants.BaseInfoListName] = listName;
                        newRow[ExportConstants.BaseInfoSiteName] = siteName;
                        newRow[ExportConstants.BaseInfoItemPath] = url;
                        newRow[ExportConstants.BaseInfoWebUrl] = webUrl;
                        newRow[ExportConstants.BaseInfoServerRelativeUrl] = serverRelativeUrl;
                        newRow[ExportConstants.BaseInfoContentTypeName] = contentType;

                    }
                }
                catch (Exception exc)
                {
                    // Any failure stops the filling at that column, and the exception is logged
                    // rather than rethrown. The caller then validates whatever partial row exists.
                    UtilityFunctions.WriteToLog(FileLocations.PluginLogFile, ExportConstants.AppendItemDataErrorMessage, exc.Message);
                }
            }
        }

        //This function fetches a File's meta data and adds it to the table.
        private void AppendFileMetadata(SPFile file)
        {
            // These values are declared outside the loops so that both catch blocks can log the
            // last field's display name and value being processed when an exception occurred.
            DateTime temp = DateTime.MinValue;
            string internalName = string.Empty;
            string displayName = string.Empty;
            string itemValueFunction = string.Empty;
         

            if (needMetaData)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (newRow == null)
                        {
                            newRow = exportTable.NewRow();
                        }

                        // Field columns are written only while this collection is iterated. If it
                        // is empty, the row keeps only what AppendItemData and the defaults put
                        // there.
                        foreach (FieldNameCollection item in exportOptions.FieldNameCollection)
                        {
                            // Each field of the source list maps to the column named by its
                            // internal name plus the Classification suffix. If exportTable has no
                            // such column, the indexer throws. The per-field catch then logs it,
                            // and processing continues with the next field.
                            foreach (SPField field in spSource.Fields)
                            {
                                try
                                {
                                    // The Attachments field gets no column value at all.
                                    if (field.InternalName != ExportConstants.Attachments)
                                    {
                                        internalName = field.InternalName;
                                        displayName = field.DisplayName;
                                        // The raw property value is turned into text once. The
                                        // type-specific branches below all start from this string,
                                        // except the fallback branch, which first checks the raw
                                        // value for null.
                                        itemValueFunction = Convert.ToString(file.ListItemProperties[internalName]);

                                        if (field.Type == MetaDataFieldType.FieldDateTime)
                                        {
                                            // AssumeUniversal treats a value without an offset as
                                            // UTC, and AdjustToUniversal keeps the result in UTC.
                                            // Subtracting siteInformation.TimeZone minutes then
                                            // gives the site-local time. For example, with
                                            // TimeZone -120, a value of 23:00 gains two hours,
                                            // becomes 01:00 the next day, and that next day's
                                            // short date is stored. Unparseable text stores
                                            // DBNull.
                                            if(DateTime.TryParse(itemValueFunction, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out temp))
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = temp.AddMinutes(-(siteInformation.TimeZone)).ToShortDateString();
                                            }
                                            else
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldCalculated)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = Convert.ToDouble(double.Parse(itemValueFunction), System.Globalization.CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldCurrency)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // Currency values follow the calculated-field path:
                                                // a current-culture parse, with DBNull for empty
                                                // text.
                                                newRow[field.InternalName + ExportConstants.Classification] = Convert.ToDouble(double.Parse(itemValueFunction), System.Globalization.CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldBoolean)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // Only an exact match with XPCTrue yields Yes. Any
                                                // other non-empty text, whatever its case or form,
                                                // yields No, and empty text yields DBNull.
                                                if (itemValueFunction == ExportConstants.XPCTrue)
                                                {
                                                    newRow[field.InternalName + ExportConstants.Classification] = ExportConstants.Yes;
                                                }
                                                else
                                                {
                                                    newRow[field.InternalName + ExportConstants.Classification] = ExportConstants.No;
                                                }
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldUser)
                                        {
                                            // User values are trimmed after the first separator
                                            // and resolved to a display name, just as in
                                            // AppendItemData. An empty lookup result stores DBNull
                                            // instead of an empty string.
                                            if (itemValueFunction.Contains(ExportConstants.Semicolon))
                                            {
                                                itemValueFunction = itemValueFunction.Substring(itemValueFunction.IndexOf(ExportConstants.Semicolon) + 1);
                                            }
                                            itemValueFunction = spSource.ParentWeb.QueryUserDisplayName(itemValueFunction, UserNameQueryType.DisplayName);

                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = itemValueFunction;
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldNumber || field.Type == MetaDataFieldType.FieldMultiChoice)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // Numbers and multi-choice values are stored as the
                                                // text that RemoveInvalidCharacters returns, not as
                                                // numeric values. A rule comparing them therefore
                                                // compares against that cleaned string.
                                                newRow[field.InternalName + ExportConstants.Classification] = helper.Utilities.RemoveInvalidCharacters(itemValueFunction);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (file.ListItemProperties[field.InternalName] != null)
                                        {
                                            // Every other field type stores its text form as-is.
                                            // The null check runs on the raw property, so a
                                            // property present with empty text stores an empty
                                            // string rather than DBNull.
                                            newRow[field.InternalName + ExportConstants.Classification] = itemValueFunction;
                                        }
                                        else
                                        {
                                            newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure on one field is logged with the file URL, the
                                    // error, the last value and the field's display name. The loop
                                    // then moves on, so one bad field does not block the others.
                                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.AppendFileMetadataErrorMessage, new object[] { file.AbsoluteUrl, ex.Message, itemValueFunction, displayName });
                                }
                            }
                        }
                    }
                }
                catch (Exception exc)
                {
                    // This catch covers failures outside the per-field block, such as enumerating
                    // either collection. When it triggers, the remaining fields are left
                    // unwritten.
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.ExportFileMetadataErrorMessage, new object[] { file.AbsoluteUrl, exc.Message, itemValueFunction, displayName });
                }
            }
        }

        //This function fetches a Folder's meta data and adds it to the table.
        private void AppendFolderMetadata(SPFolder folder)
        {
            // Same shape as AppendFileMetadata, but it reads the folder's properties. The
            // differences lie in which value each numeric branch parses and with which culture.
            DateTime temp = DateTime.MinValue;
            string internalName = string.Empty;
            string displayName = string.Empty;
            string itemValueFunction = string.Empty;
           

            if (needMetaData)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (newRow == null)
                        {
                            newRow = exportTable.NewRow();
                        }

                        foreach (FieldNameCollection item in exportOptions.FieldNameCollection)
                        {
                            foreach (SPField field in spSource.Fields)
                            {
                                try
                                {
                                    if (field.InternalName != ExportConstants.Attachments)
                                    {
                                        internalName = field.InternalName;
                                        displayName = field.DisplayName;
                                        // The folder's property is converted to text for the empty
                                        // checks. The calculated, currency and fallback branches
                                        // below still read the raw property again and call
                                        // ToString on it.
                                        itemValueFunction = Convert.ToString(folder.ListItemProperties[internalName]);
                                        if (field.Type == MetaDataFieldType.FieldDateTime)
                                        {
                                            if (DateTime.TryParse(itemValueFunction, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out temp))
                                            {
                                                // Date handling matches the file path: parse as UTC,
                                                // subtract siteInformation.TimeZone minutes, and
                                                // store the current-culture short date, or DBNull
                                                // when parsing fails.
                                                newRow[field.InternalName + ExportConstants.Classification] = temp.AddMinutes(-(siteInformation.TimeZone)).ToShortDateString();
                                            }
                                            else
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldCalculated)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // The calculated value is reread from the property
                                                // and parsed with the current culture. A non-numeric
                                                // result throws, and the per-field catch logs it.
                                                newRow[field.InternalName + ExportConstants.Classification] = Convert.ToDouble(double.Parse(folder.ListItemProperties[field.InternalName].ToString()), System.Globalization.CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldCurrency)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // Unlike the calculated branch, currency is parsed
                                                // with the invariant culture, so the decimal point
                                                // must be a period. For example, "12.50" parses to
                                                // 12.5 whatever the thread culture is.
                                                newRow[field.InternalName + ExportConstants.Classification] = double.Parse(folder.ListItemProperties[field.InternalName].ToString(), System.Globalization.CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldBoolean)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // The same Yes/No/DBNull mapping as for files: only
                                                // an exact XPCTrue gives Yes.
                                                if (itemValueFunction == ExportConstants.XPCTrue)
                                                {
                                                    newRow[field.InternalName + ExportConstants.Classification] = ExportConstants.Yes;
                                                }
                                                else
                                                {
                                                    newRow[field.InternalName + ExportConstants.Classification] = ExportConstants.No;
                                                }
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldUser)
                                        {
                                            if (itemValueFunction.Contains(ExportConstants.Semicolon))
                                            {
                                                itemValueFunction = itemValueFunction.Substring(itemValueFunction.IndexOf(ExportConstants.Semicolon) + 1);
                                            }
                                            // The trimmed user text is resolved through the source
                                            // list's parent web, not the folder's own web.
                                            itemValueFunction = spSource.ParentWeb.QueryUserDisplayName(itemValueFunction, UserNameQueryType.DisplayName);

                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = itemValueFunction;
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldNumber || field.Type == MetaDataFieldType.FieldMultiChoice)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // As for files, numbers and multi-choice values are
                                                // stored as cleaned text.
                                                newRow[field.InternalName + ExportConstants.Classification] = helper.Utilities.RemoveInvalidCharacters(itemValueFunction);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (folder.ListItemProperties[field.InternalName] != null)
                                        {
                                            // ToString on the raw property replaces the
                                            // pre-converted text here. The null check just above
                                            // guards this call.
                                            newRow[field.InternalName + ExportConstants.Classification] = folder.ListItemProperties[field.InternalName].ToString();
                                        }
                                        else
                                        {
                                            newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Logged arguments: folder URL, error message, last value and
                                    // display name. Processing then continues with the next field.
                                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.AppendFolderMetadataErrorMessage, new object[] { folder.AbsoluteUrl, ex.Message, itemValueFunction, displayName });
                                }
                            }
                        }
                    }
                }
                catch (Exception exc)
                {
                    // Outer failures are logged under the folder export message, and the rest of
                    // the fields are skipped.
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.ExportFolderMetadataErrorMessage, new object[] { folder.AbsoluteUrl, exc.Message, itemValueFunction, displayName });
                }
            }
        }

        //This function fetches a ListItem's meta data and adds it to the table.
        private void AppendMetadata(SPListItem item)
        {
            // List item variant of the same mapping. Calculated and currency values here are both
            // parsed with the invariant culture, and log entries join the URL and the error into
            // one argument.
            DateTime temp = DateTime.MinValue;
            string internalName = string.Empty;
            string displayName = string.Empty;
            string itemValueFunction = string.Empty;
         
            if (needMetaData)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (newRow == null)
                        {
                            newRow = exportTable.NewRow();
                        }

                        foreach (FieldNameCollection fieldRow in exportOptions.FieldNameCollection)
                        {
                            foreach (SPField field in spSource.Fields)
                            {
                                try
                                {
                                    if (field.InternalName != ExportConstants.Attachments)
                                    {
                                        internalName = field.InternalName;
                                        displayName = field.DisplayName;
                                        // Values come from the item's property collection, keyed
                                        // by the field's internal name.
                                        itemValueFunction = Convert.ToString(item.ListItemProperties[internalName]);
                                        if (field.Type == MetaDataFieldType.FieldDateTime)
                                        {
                                            if (DateTime.TryParse(itemValueFunction, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out temp))
                                            {
                                                // The item date path applies the same UTC parse and
                                                // siteInformation.TimeZone shift as files and
                                                // folders.
                                                newRow[field.InternalName + ExportConstants.Classification] = temp.AddMinutes(-(siteInformation.TimeZone)).ToShortDateString();
                                            }
                                            else
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldCalculated)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // The invariant-culture provider belongs to
                                                // double.Parse here. A value such as "3.75"
                                                // therefore parses to 3.75 in any thread culture,
                                                // while "3,75" would fail and be logged.
                                                newRow[field.InternalName + ExportConstants.Classification] = Convert.ToDouble(double.Parse(item.ListItemProperties[field.InternalName].ToString(), System.Globalization.CultureInfo.InvariantCulture));
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldCurrency)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // Currency follows the same invariant parse. The
                                                // result is stored as a double, so numeric
                                                // comparisons in the filter expression work on it.
                                                newRow[field.InternalName + ExportConstants.Classification] = double.Parse(item.ListItemProperties[field.InternalName].ToString(), System.Globalization.CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldBoolean)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // The same Yes/No/DBNull mapping applies to item
                                                // booleans.
                                                if (itemValueFunction == ExportConstants.XPCTrue)
                                                {
                                                    newRow[field.InternalName + ExportConstants.Classification] = ExportConstants.Yes;
                                                }
                                                else
                                                {
                                                    newRow[field.InternalName + ExportConstants.Classification] = ExportConstants.No;
                                                }
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }

                                        }
                                        else if (field.Type == MetaDataFieldType.FieldUser)
                                        {
                                            if (itemValueFunction.Contains(ExportConstants.Semicolon))
                                            {
                                                itemValueFunction = itemValueFunction.Substring(itemValueFunction.IndexOf(ExportConstants.Semicolon) + 1);
                                            }
                                            // After trimming, the display name lookup result
                                            // replaces the text. An empty result falls to DBNull
                                            // below.
                                            itemValueFunction = spSource.ParentWeb.QueryUserDisplayName(itemValueFunction, UserNameQueryType.DisplayName);
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = itemValueFunction;
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (field.Type == MetaDataFieldType.FieldNumber || field.Type == MetaDataFieldType.FieldMultiChoice)
                                        {
                                            if (!string.IsNullOrEmpty(itemValueFunction))
                                            {
                                                // Numbers and multi-choice values are stored as the
                                                // cleaned text.
                                                newRow[field.InternalName + ExportConstants.Classification] = helper.Utilities.RemoveInvalidCharacters(itemValueFunction);
                                            }
                                            else
                                            {
                                                newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                            }
                                        }
                                        else if (item.ListItemProperties[field.InternalName] != null)
                                        {
                                            // The fallback branch stores the raw property's string
                                            // form, and DBNull when the property is null.
                                            newRow[field.InternalName + ExportConstants.Classification] = item.ListItemProperties[field.InternalName].ToString();
                                        }
                                        else
                                        {
                                            newRow[field.InternalName + ExportConstants.Classification] = DBNull.Value;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // The URL and the error message are joined with
                                    // MessageSeparator into a single log argument, followed by the
                                    // value and the display name.
                                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.AppendItemMetadataErrorMessage, new object[] { item.AbsoluteUrl + ExportConstants.MessageSeparator + ex.Message, itemValueFunction, displayName });
                                }
                            }
                        }
                    }
                }
                catch (Exception exc)
                {
                    // This catch covers failures around the loops, such as enumerating the fields.
                    // The fields not yet processed stay unset.
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.ExportItemMetadataErrorMessage, new object[] { item.AbsoluteUrl + ExportConstants.MessageSeparator + exc.Message, itemValueFunction, displayName });
                }
            }
        }

        /// <summary>
        /// Computes a date window relative to DateTime.Today for the chosen option. Both outputs
        /// start as MinValue, and the option decides which of them is moved. Options that set only
        /// the end date leave the start at MinValue, and an option not matched below leaves both at
        /// MinValue.
        /// </summary>
        private void CalculateDateRange(DateRangeEnum selectedOption, out DateTime startDate, out DateTime endDate)
        {
            DateTime tempStart = DateTime.MinValue;
            DateTime tempEnd = DateTime.MinValue;


            // The week starts on Sunday. The start is the most recent Sunday, which is today
            // itself on a Sunday, and the end is today. For example, on a Wednesday the start is
            // today minus 3 days.
            if (selectedOption == DateRangeEnum.WithinThisWeek)
            {
                DateTime tDated = DateTime.Today;
                tempEnd = tDated.Date;
                DayOfWeek currentWeekDay = tempEnd.DayOfWeek;
                try
                {
                    switch (currentWeekDay)
                    {
                        case DayOfWeek.Sunday: { tempStart = tempEnd; }
                            break;
                        case DayOfWeek.Monday: { tempStart = tempEnd.AddDays(-1); }
                            break;
                        case DayOfWeek.Tuesday: { tempStart = tempEnd.AddDays(-2); }
                            break;
                        case DayOfWeek.Wednesday: { tempStart = tempEnd.AddDays(-3); }
                            break;
                        case DayOfWeek.Thursday: { tempStart = tempEnd.AddDays(-4); }
                            break;
                        case DayOfWeek.Friday: { tempStart = tempEnd.AddDays(-5); }
                            break;
                        case DayOfWeek.Saturday: { tempStart = tempEnd.AddDays(-6); }
                            break;
                        default:
                            UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage1, ExportConstants.CalculateDateRangeErrorMessage2);
                            break;
                    }

                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage1, exc.Message);
                }

            }
            else if (selectedOption == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    // The start is the first of the current month. For example, on the 17th,
                    // subtracting 16 days gives the 1st. The end is today.
                    tempEnd = DateTime.Today.Date;
                    tempStart = tempEnd.AddDays(-(tempEnd.Day - 1));
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage3, exc.Message);
                }
            }
            else if (selectedOption == DateRangeEnum.WithinLastWeek)
            {
                DateTime tDatee = DateTime.Today;
                DateTime weekCurrentDay = tDatee.Date;
                DayOfWeek currentWeekDay = weekCurrentDay.DayOfWeek;
                try
                {
                    switch (currentWeekDay)
                    {
                        // The end is the Saturday just before the current Sunday-based week. For
                        // example, on a Wednesday that is today minus 4, and on a Saturday it is
                        // today minus 7. The start is then six days earlier, the Sunday of that
                        // previous week.
                        case DayOfWeek.Sunday: { tempEnd = weekCurrentDay.AddDays(-1); }
                            break;
                        case DayOfWeek.Monday: { tempEnd = weekCurrentDay.AddDays(-2); }
                            break;
                        case DayOfWeek.Tuesday: { tempEnd = weekCurrentDay.AddDays(-3); }
                            break;
                        case DayOfWeek.Wednesday: { tempEnd = weekCurrentDay.AddDays(-4); }
                            break;
                        case DayOfWeek.Thursday: { tempEnd = weekCurrentDay.AddDays(-5); }
                            break;
                        case DayOfWeek.Friday: { tempEnd = weekCurrentDay.AddDays(-6); }
                            break;
                        case DayOfWeek.Saturday: { tempEnd = weekCurrentDay.AddDays(-7); }
                            break;

                    }
                    // Subtracting six days makes a seven-day inclusive range from Sunday to
                    // Saturday.
                    tempStart = tempEnd.AddDays(-6);
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage4, exc.Message);
                }

            }
            else if (selectedOption == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    DateTime lastMonthCurrentDay = DateTime.Today.Date;
                    // Subtracting the day number from today lands on the last day of the previous
                    // month. For example, on the 17th, minus 17 gives the last day of the month
                    // before. The start then steps back to that month's 1st: from day 30,
                    // subtracting 29 gives day 1.
                    tempEnd = lastMonthCurrentDay.AddDays(-lastMonthCurrentDay.Day);
                    tempStart = tempEnd.AddDays(-(tempEnd.Day - 1));
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage5, exc.Message);
                }

            }
            else if (selectedOption == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only the end date is set, so the start stays MinValue and the window is
                    // open-ended below today.
                    tempEnd = DateTime.Today.Date;
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage6, exc.Message);
                }

            }
            else if (selectedOption == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    // As with today, only the end moves, here to yesterday. The start remains
                    // MinValue.
                    tempEnd = DateTime.Today.Date.AddDays(-1);
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage7, exc.Message);
                }

            }
            else if (selectedOption == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    tempEnd = DateTime.Today.Date;
                    // Today minus 6 through today gives seven calendar days, both ends included.
                    tempStart = tempEnd.AddDays(-6);
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage8, exc.Message);
                }

            }
            else if (selectedOption == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    tempEnd = DateTime.Today.Date;
                    // The offset is -7 * 2 + 1 = -13, so the window covers fourteen calendar days
                    // including today.
                    tempStart = tempEnd.AddDays(-7 * 2 + 1);
                }
                catch (Exception exc)
                {
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.CalculateDateRangeErrorMessage9, exc.Message);
                }

            }
            // The outputs are assigned after every branch, so the out parameters are set on every
            // path, including failures logged in the catch blocks.
            startDate = tempStart;
            endDate = tempEnd;
        }

        //This function validates meta data rule against meta data of item
        private MetadataRuleValidationResult ValidateExportRule(out string errorMessage, string expression, string expressionOrValue)
        {
            // Rows are matched by DataTable.Select against a table holding only the current row.
            // The result starts as ErrorOccurred, and it is returned unchanged with an empty
            // message when exportTable is null.
            DataRow[] rows = null;
            MetadataRuleValidationResult isRuleOk = MetadataRuleValidationResult.ErrorOccurred;
            errorMessage = "";

            if (exportTable != null)
            {
                try
                {
                    // Clearing the rows first ensures the filter sees only the object being
                    // validated now, not rows left by earlier calls.
                    exportTable.Rows.Clear();

                    if (newRow != null)
                    {
                        // AcceptChanges marks the added row as Unchanged, so its values read as
                        // current ones during Select. Without newRow the table stays empty, and
                        // any non-empty expression ends as NotSatisfied.
                        exportTable.Rows.Add(newRow);
                        newRow.AcceptChanges();
                    }

                    // An empty expression means no rule to test, so the object counts as
                    // satisfying it.
                    if (expression != string.Empty)
                    {
                        // The filterBuilder field chooses the second argument over the first as
                        // the filter. ValidateList passes null for that second argument.
                        if (filterBuilder)
                        {
                            rows = exportTable.Select(expressionOrValue);
                        }
                        else
                        {
                            rows = exportTable.Select(expression);
                        }

                        // With at most one row in the table, exactly one match means the row
                        // passed the filter. Zero matches gives NotSatisfied.
                        if ((rows != null) && (rows.Length == 1))
                        {
                            isRuleOk = MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            isRuleOk = MetadataRuleValidationResult.NotSatisfied;
                        }
                    }
                    else
                    {
                        isRuleOk = MetadataRuleValidationResult.Satisfied;
                    }
                }
                catch (Exception exc)
                {
                    // A malformed expression or an unknown column name throws inside Select and
                    // lands here. The result is ErrorOccurred with a message for the caller, and
                    // the failure is logged along with exportConditions.
                    isRuleOk = MetadataRuleValidationResult.ErrorOccurred;
                    errorMessage = ExportConstants.ValidateExportRuleErrorMessage1 + exc.Message;
                    UtilityFunctions.WriteToLog(FileLocations.ExportingLogFile, ExportConstants.ValidateExportRuleErrorMessage2, new object[] { exc.Message, exportConditions });
                }
            }
            return isRuleOk;
        }

        //This functions validates if a List should be selected as per the condition specified for exporting Lists
        public bool ValidateList(SPList list)
        {
            // The list is not selected unless a branch below sets this to true, so an exception
            // leaves the list out.
            bool selected = false;

            // This call sits outside the try, so any exception it raises reaches the caller
            // instead of being logged here.
            SetSSGuideFolderStatus(list);

            try
            {
                // Rules are evaluated only when the list rule is switched on and at least one list
                // metadata rule exists. Otherwise the list is selected without any check.
                if (exportOptions.ListRuleSettings.ApplyMigrationCondition && exportOptions.ListMetadataRules.Count > 0)
                {
                    // The parameterless overload prepares the defaults before the row is filled.
                    SetDefaultMetaDataTableContents();

                    // The arguments map by position: the list title goes in as the ID, stored in
                    // the unique ID column because isListItem is false. The root folder's content
                    // type name fills the title column, its ModifiedBy fills both user columns,
                    // and both dates are the current time.
                    AppendItemData(DateTime.Now, DateTime.Now, 1, list.Title, list.RootFolder.ContentTypeName, currentDescription, currentAuthor, currentEditor, list.RootFolder.ModifiedBy, list.RootFolder.ModifiedBy, currentListName, currentSiteName, false, currentCheckOutUser, currentVersion, currentUrl, currentWebUrl, currentServerRelativeUrl, currentContentType);

                    string errorMessage = string.Empty;
                    //validate metadata rule
                    MetadataRuleValidationResult result = ValidateExportRule(out errorMessage, exportConditions, null);

                    // The outcome is selected when MigrateIfRuleSatisfied is true and the rule is
                    // satisfied, or when it is false and the rule is not satisfied. ErrorOccurred
                    // selects the list in neither case.
                    if (result == MetadataRuleValidationResult.Satisfied && exportOptions.ListRuleSettings.MigrateIfRuleSatisfied)
                    {
                        selected = true;
                    }
                    else if (result == MetadataRuleValidationResult.NotSatisfied && !exportOptions.ListRuleSettings.MigrateIfRuleSatisfied)
                    {
                        selected = true;
                    }
                }
                else
                {
                    selected = true;
                }
            }
            catch (Exception exc)
            {
                // Failures are logged to the validation log, and the list is reported as not
                // selected.
                UtilityFunctions.WriteToLog(FileLocations.ValidationLogFile, ExportConstants.ValidateListErrorMessage2, exc.Message);
            }
            finally
            {
                if (list != null)
                {
                    list = null;
                }
            }
            return selected;
        }

        //This functions validates if a folder should be Migrated as per the condition specified for exporting folders
        public bool ValidateFolder(SPFolder folder, string nonMigrateFoldersInside, bool selectedForMigrate, double spPosition)
        {
            // The folder is not selected unless one of the branches below sets this.
            bool selected = false;
            // This call runs first, and the folderRuleValidationResult check below follows it.
            IsValidFolderInDocumentLibrary(folder, false);

            // When do-not-migrate is chosen, a true folderRuleValidationResult is reset to false.
            // That makes the metadata rule check below run instead of being skipped.
            if (isDoNotMigrateSelected && folderRuleValidationResult)
            {
                folderRuleValidationResult = false;
            }
            try
            {
                // A non-empty thumbnailFileName field leaves the result false, so the folder is
                // not selected.
                if (string.IsNullOrEmpty(thumbnailFileName))
                {
                    // A folder already marked for migration by the caller is selected without any
                    // rule check.
                    if (!selectedForMigrate)
                    {
                        // Rules run only when they are enabled, at least one folder rule exists,
                        // and folderRuleValidationResult is false. Any other combination selects
                        // the folder.
                        if (exportOptions.FolderRuleSettings.ApplyMigrationCondition && exportOptions.FolderMetadataRules.Count > 0 && !folderRuleValidationResult)
                        {
                            // The order matters: defaults first, then the task settings, then the
                            // base properties, then the folder's field values. Everything must be
                            // in newRow before ValidateExportRule adds it to the table.
                            SetDefaultMetaDataTableContents(folder);

                            SetTaskSettingsFromTemp(spTaskGUID);

                            // For folders, isListItem is true, so folderItemId goes to the list
                            // item ID column. The size argument is 0.
                            AppendItemData(folderCreatedDate, folderModifiedDate, 0, folderItemId, folderTitle, currentDescription, currentAuthor, folderEditor, folderCreatedBy, folderModifiedBy, currentListName, currentSiteName, true, currentCheckOutUser, currentVersion, currentUrl, currentWebUrl, currentServerRelativeUrl, currentContentType);

                            AppendFolderMetadata(folder);

                            string errorMessage = string.Empty;
                            //Validate metadata condition
                            MetadataRuleValidationResult isRuleOk = ValidateExportRule(out errorMessage, folderConditions, folderFilterExpression);

                            //Validate metadata rule
                            if (isRuleOk == MetadataRuleValidationResult.Satisfied && exportOptions.FolderRuleSettings.MigrateIfRuleSatisfied)
                            {
                                // Selection follows the same rule: satisfied with
                                // MigrateIfRuleSatisfied, or not satisfied without it.
                                // ErrorOccurred leaves the folder unselected.
                                selected = true;
                            }
                            else if (isRuleOk == MetadataRuleValidationResult.NotSatisfied && !exportOptions.FolderRuleSettings.MigrateIfRuleSatisfied)
                            {
                                selected = true;
                            }
                        }
                        else
                        {
                            selected = true;
                        }
                    }
                    else
                    {
                        selected = true;
                    }
                }
            }
            catch (Exception exc)
            {

                // The exception is logged to the folder validation log, and the folder stays
                // unselected.
                UtilityFunctions.WriteToLog(FileLocations.FolderValidationLogFile, ExportConstants.ValidateFolderErrorMessage1, exc.Message);
            }
            finally
            {
                // Clearing newRow on every exit makes the next Append call create a new row,
                // instead of carrying this folder's values into the next object.
                newRow = null;
            }
            return selected;
        }

        //This functions validates if a file should be migrated as per the condition specified for exporting files
        public bool ValidateFileForMigration(SPFile file, double spPosition)
        {
            // The file is not selected unless a branch below sets this to true.
            bool selected = false;

            // This call runs before the thumbnailFileName check below.
            GetThumbnailFileName(file);

            // As for folders, do-not-migrate resets a true ruleValidationResult so that the
            // metadata rules are evaluated.
            if (isDoNotMigrateSelected && ruleValidationResult)
            {
                ruleValidationResult = false;
            }

            try
            {
                // A non-empty thumbnailFileName leaves the file unselected without checking any
                // rules.
                if (string.IsNullOrEmpty(thumbnailFileName))
                {
                    // Rules run only when they are enabled, at least one item rule exists, and
                    // ruleValidationResult is false. Otherwise the file is selected directly.
                    if (exportOptions.ItemRuleSettings.ApplyMigrationCondition && exportOptions.ItemMetadataRules.Count > 0 && !ruleValidationResult)
                    {
                        SetDefaultMetaDataTableContents(file);

                        SetTaskSettingsFromTemp(spTaskGUID);

                        // The file's base properties come from the current* fields, which
                        // SetDefaultMetaDataTableContents and SetTaskSettingsFromTemp run just
                        // before. isListItem is false, so the ID goes into the unique ID column.
                        AppendItemData(currentCreatedDate, currentModifiedDate, currentSize, currentItemId, currentTitle, currentDescription, currentAuthor, currentEditor, currentCreatedBy, currentModifiedBy, currentListName, currentSiteName, false, currentCheckOutUser, currentVersion, currentUrl, currentWebUrl, currentServerRelativeUrl, currentContentType);

                        // Field values are added to the same newRow, after the base properties.
                        AppendFileMetadata(file);

                        string errorMessage = string.Empty;
                        //Validates meta datacondition in export task
                        MetadataRuleValidationResult isRuleOk = ValidateExportRule(out errorMessage, fileConditions, itemFilterExpression);

                        // The file is selected on a satisfied rule with MigrateIfRuleSatisfied, or
                        // on a failed rule without it.
                        if (isRuleOk == MetadataRuleValidationResult.Satisfied && exportOptions.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            selected = true;
                        }
                        else if (isRuleOk == MetadataRuleValidationResult.NotSatisfied && !exportOptions.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            selected = true;
                        }

                        // When isCopy is set, the file is selected whatever the rule outcome,
                        // including ErrorOccurred.
                        if (!selected && isCopy)
                        {
                            selected = true;
                        }

                    }
                    else
                    {
                        selected = true;
                    }

                }
            }
            catch (Exception exc)
            {
                // The exception is logged to the validation log, and the result stays false unless
                // selection had already been decided.
                UtilityFunctions.WriteToLog(FileLocations.ValidationLogFile, ExportConstants.ValidateFileForMigrationErrorMessage2, exc.Message);
            }
            finally
            {
                // newRow is cleared on every exit so that the next validation builds a new row.
                newRow = null;
            }

            return selected;
        }

        //This functions validates if a Item should be migrated as per the condition specified for exporting Item
        public bool ValidateItemForMigration(SPListItem item, double spPosition)
        {
            // The item is not selected unless a branch below sets this to true.
            bool selected = false;

            // The list item counterpart of GetThumbnailFileName. It runs before the
            // thumbnailFileName check.
            GetThumbnailListItemName(item);
            // A true ruleValidationResult is reset when do-not-migrate is chosen, so the rules
            // below are evaluated.
            if (isDoNotMigrateSelected && ruleValidationResult)
            {
                ruleValidationResult = false;
            }

            try
            {
                // A non-empty thumbnailFileName leaves the item unselected.
                if (string.IsNullOrEmpty(thumbnailFileName))
                {
                    // The enabling conditions are the same ones used for files, because items
                    // share the item rule settings and rule list.
                    if (exportOptions.ItemRuleSettings.ApplyMigrationCondition && exportOptions.ItemMetadataRules.Count > 0 && !ruleValidationResult)
                    {
                        SetDefaultMetaDataTableContents(item);

                        SetTaskSettingsFromTemp(spTaskGUID);

                        // The base properties are written from the current* fields with isListItem
                        // false, so currentItemId lands in the unique ID column.
                        AppendItemData(currentCreatedDate, currentModifiedDate, currentSize, currentItemId, currentTitle, currentDescription, currentAuthor, currentEditor, currentCreatedBy, currentModifiedBy, currentListName, currentSiteName, false, currentCheckOutUser, currentVersion, currentUrl, currentWebUrl, currentServerRelativeUrl, currentContentType);

                        string errorMessage = string.Empty;

                        // The item's field values are added after the base data, and before the
                        // row goes to the table.
                        AppendMetadata(item);

                        // Items are tested with the same fileConditions and itemFilterExpression
                        // that files use.
                        MetadataRuleValidationResult isRuleOk = ValidateExportRule(out errorMessage, fileConditions, itemFilterExpression);

                        // The same selection rule applies: satisfied with MigrateIfRuleSatisfied,
                        // or not satisfied without it.
                        if (isRuleOk == MetadataRuleValidationResult.Satisfied && exportOptions.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            selected = true;
                        }
                        else if (isRuleOk == MetadataRuleValidationResult.NotSatisfied && !exportOptions.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            selected = true;
                        }

                        // When isCopy is set, the item is selected even when the rule did not
                        // select it or failed.
                        if (!selected && isCopy)
                        {
                            selected = true;
                        }

                    }
                    else
                    {
                        selected = true;
                    }

                }
            }
            catch (Exception exc)
            {
                // The exception is logged, and the item is reported as not selected unless the
                // flag was already set.
                UtilityFunctions.WriteToLog(FileLocations.ValidationLogFile, ExportConstants.ValidateItemForMigrationErrorMessage2, exc.Message);

            }
            finally
            {
                // Resetting newRow here keeps one item's values out of the next validation's row.
                newRow = null;
            }

            return selected;
        }

        /// <summary>
        /// Validates the Task.
        /// </summary>
        /// <returns>Returns whether the task can run</returns>
        public RunTaskResult ValidateTask(TaskBase taskBase, string taskName, string taskType)
        {
            // The result is CanRun whatever arguments are passed.
            RunTaskResult canTaskRun1 = RunTaskResult.CanRun;
            return canTaskRun1;
        }
    }
}
