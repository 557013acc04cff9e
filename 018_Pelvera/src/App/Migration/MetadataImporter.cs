/*
 * Builds the export data for one migrated item. Rule templates held in itemRuleField and
 * folderRuleField become concrete filter text by substituting date and user-name tokens taken from
 * the item being processed. The item's properties and mapped column values are written into one
 * pending DataRow, currentRow, made from exportTable. Each token method starts by deleting
 * currentRow and clearing exportTable's rows, so it has to run before the row writers for an item;
 * calling one after the row is filled throws that row away. The writers create currentRow when
 * needed, act only while isRowFillEnabled is set, and log failures through ExportLogger instead of
 * throwing.
 */
using System;
using System.Data;
using System.Globalization;
using System.Data.SqlClient;

using Microsoft.SharePoint.Client;

using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model;

using Items;
using Logging;
using SheetReading;


namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region - Private method -

        /// <summary>
        /// Maps a language name to one of two codes by comparing its lower-cased form with three
        /// accepted spellings for each language: an alias, the code itself and one more value (for
        /// the second language that value is Strings.YesValue()). Input that matches neither set
        /// gives string.Empty, so callers must treat an empty result as "unknown".
        /// </summary>
        private string MapLanguageCode(string strName)
        {
            string strLanguageCode = string.Empty;
            // ToLower uses the current culture, and a null strName throws here before any
            // comparison is made.
            string lowerName = strName.ToLower();

            if (lowerName == Strings.LanguageFirstAlias() || lowerName == Strings.LanguageFirstCode() || lowerName == Strings.LanguageFirstAltAlias())
            {
                strLanguageCode = Strings.LanguageFirstCode();
            }
            else if (lowerName == Strings.LanguageSecondAlias() || lowerName == Strings.LanguageSecondCode() || lowerName == Strings.YesValue())
            {
                strLanguageCode = Strings.LanguageSecondCode();
            }

            // Stays string.Empty unless one of the two branches above matched.
            return strLanguageCode;
        }

        /// <summary>
        /// Discards the pending export row and empties the export table, in that order. Both steps
        /// are skipped when their field is null, so this is harmless before anything has been
        /// created.
        /// </summary>
        private void ClearExportState()
        {
            if (currentRow != null)
            {
                currentRow.Delete();
                // Setting the field to null is what makes the next CopyRowToExport, WriteExportRow
                // or WriteFieldValues call build a fresh row with exportTable.NewRow() instead of
                // reusing the deleted one.
                currentRow = null;
            }

            if (exportTable != null)
            {
                // Rows.Clear removes the data rows only; the table's column schema stays, and the
                // row writers depend on it.
                exportTable.Rows.Clear();
            }
        }

        /// <summary>
        /// Turns the item rule template into filter text for a DocumentFile. The template is
        /// reloaded, then up to four tokens are substituted in a fixed order: Now, UserName, Today,
        /// ModifiedUserName. Any token found sets useAlternateSelect. Each date token uses the
        /// item's created or modified time plus one second, or DateTime.MinValue when the item has
        /// no date. The user-name tokens look the item's user up in dtUserName.
        /// </summary>
        private void ApplyTokensFromItem(DocumentFile rules)
        {
            try
            {
                // Cleared first so that the flag reports only tokens found in this item's
                // template, not in an earlier one.
                useAlternateSelect = false;
                // Same reset as ClearExportState: a new item's filter invalidates any row built
                // for the previous item.
                if (currentRow != null)
                {
                    currentRow.Delete();
                    currentRow = null;
                }

                if (exportTable != null)
                {
                    exportTable.Rows.Clear();
                }

                // Re-reading the template on every call is what lets substitution repeat per item.
                // itemRuleValue holds the substituted result, so without this reload the second
                // item would find no tokens left to replace.
                itemRuleValue = itemRuleField.ToString();

                if (itemRuleValue.Contains(Strings.NowToken()))
                {
                    useAlternateSelect = true;
                    // Only ever set to true here; nothing in these methods sets migrateOnFallback
                    // back to false, so once a date token is seen with the setting on, it stays
                    // set for later items.
                    if (ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                    {
                        migrateOnFallback = true;
                    }

                    DateTime filterDT;
                    if (rules.DateIsSet())
                    {
                        // The extra second moves the bound past the item's own timestamp: a
                        // created time of 10:15:30 is written as 10:15:31 in FilterDateFormat.
                        filterDT = rules.CreatedDateTime().AddSeconds(1);
                    }
                    else
                    {
                        // An item without a date falls back to DateTime.MinValue, so the rule
                        // still gets a well-formed date value.
                        filterDT = DateTime.MinValue;
                    }

                    // String.Replace swaps every occurrence of the token, so a template that uses
                    // Now twice gets the same date in both places.
                    itemRuleValue = itemRuleValue.Replace(Strings.NowToken(), Strings.FilterPrefix() + filterDT.ToString(Strings.FilterDateFormat()) + Strings.FilterSuffix());
                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.NowFilterLogMessage(), itemRuleValue);
                }

                // Resolves the UserName token through dtUserName. Only this branch also records
                // iUserId and iDateTime from the matching row.
                if (itemRuleValue.Contains(Strings.UserNameToken()))
                {
                    useAlternateSelect = true;
                    DataRow[] drCollections = null;
                    string strUserNameValue = "";
                    string domainName = string.Empty;

                    // ResetStatus is called before DateIsSet is checked, so the date test below
                    // sees the item's state after the reset.
                    rules.ResetStatus();

                    if (rules.DateIsSet())
                    {
                        // The user name is passed through QuoteFilterValue before it is appended
                        // to the DataTable.Select expression built from UserNameSelectPrefix.
                        drCollections = dtUserName.Select(Strings.UserNameSelectPrefix() + TokenEncoder.FormatHelper.QuoteFilterValue(rules.GetUserName()));
                        // Only exactly one match counts. Zero or several matching rows both take
                        // the fallback below, so duplicate user entries never pick an arbitrary
                        // row.
                        if (drCollections != null && drCollections.Length == 1)
                        {
                            object[] tempRow = drCollections[0].ItemArray;
                            // Column 1 of the matched row is the text substituted into the filter,
                            // and column 3 is the domain; the code depends on this column order in
                            // dtUserName.
                            strUserNameValue = tempRow[1].ToString();
                            domainName = tempRow[3].ToString();
                            // iUserId is a field that is not cleared on a lookup miss. The domain
                            // branch below uses only the domain found for this item.
                            iUserId = domainName;
                            // The return value is ignored: if column 1 does not parse, TryParse
                            // leaves iDateTime at DateTime.MinValue.
                            DateTime.TryParse(strUserNameValue, out iDateTime); 
                        }
                        else
                        {
                            // The fallback text comes from DateTime.MinValue.ToString(), which
                            // uses the current culture's default pattern rather than
                            // FilterDateFormat.
                            DateTime dtDefault = DateTime.MinValue;
                            strUserNameValue = dtDefault.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtDefault = DateTime.MinValue;
                        strUserNameValue = dtDefault.ToString();
                    }

                    // domainName is non-empty only after a single match with a non-empty column 3.
                    // In that case the value is joined to the domain with DomainNameSeparator
                    // instead of ending with UserNameFilterSuffix.
                    if (!string.IsNullOrEmpty(domainName))
                    {
                        itemRuleValue = itemRuleValue.Replace(Strings.UserNameToken(), Strings.FilterPrefix() + strUserNameValue + Strings.DomainNameSeparator() + domainName);
                    }
                    else
                    {
                        itemRuleValue = itemRuleValue.Replace(Strings.UserNameToken(), Strings.FilterPrefix() + strUserNameValue + Strings.UserNameFilterSuffix());
                    }
                }

                // Today is handled like Now but is based on the modified time. It also sets
                // migrateOnFallback when MigrateIfRuleSatisfied is on.
                if (itemRuleValue.Contains(Strings.TodayToken()))
                {
                    useAlternateSelect = true;
                    if (ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                    {
                        migrateOnFallback = true;
                    }
                    DateTime filterDT;
                    if (rules.DateIsSet())
                    {
                        // One second is added here as well: a modified time of 08:00:59 becomes
                        // 08:01:00.
                        filterDT = rules.ModifiedDateTime().AddSeconds(1);
                    }
                    else
                    {
                        filterDT = DateTime.MinValue;
                    }

                    // For DocumentFile items this token is wrapped with TodayFilterPrefix; the
                    // FileItem and ExportItem versions use ModifiedFilterPrefix instead.
                    itemRuleValue = itemRuleValue.Replace(Strings.TodayToken(), Strings.TodayFilterPrefix() + filterDT.ToString(Strings.FilterDateFormat()) + Strings.FilterSuffix());
                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.TodayFilterLogMessage(), itemRuleValue);
                }

                // The same single-match lookup as UserName, but it takes only column 1: no
                // ResetStatus call, no domain and no update of iUserId or iDateTime.
                if (itemRuleValue.Contains(Strings.ModifiedUserNameToken()))
                {
                    useAlternateSelect = true;
                    DataRow[] drCollections = null;
                    string strUserNameValue = "";

                    if (rules.DateIsSet())
                    {
                        drCollections = dtUserName.Select(Strings.UserNameSelectPrefix() + TokenEncoder.FormatHelper.QuoteFilterValue(rules.GetUserName()));
                        if (drCollections != null && drCollections.Length == 1)
                        {
                            object[] tempRow = drCollections[0].ItemArray;
                            strUserNameValue = tempRow[1].ToString();
                        }
                        else
                        {
                            DateTime dtDefault = DateTime.MinValue;
                            strUserNameValue = dtDefault.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtDefault = DateTime.MinValue;
                        strUserNameValue = dtDefault.ToString();
                    }

                    // The looked-up value, or the MinValue text, is wrapped with
                    // ModifiedFilterPrefix and FilterSuffix.
                    itemRuleValue = itemRuleValue.Replace(Strings.ModifiedUserNameToken(), Strings.ModifiedFilterPrefix() + strUserNameValue + Strings.FilterSuffix());
                }
            }
            catch (Exception filterEx)
            {
                // On any failure the error is logged and the method returns. itemRuleValue keeps
                // whatever substitutions were already made, and useAlternateSelect keeps whatever
                // value it had reached.
                ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.DocumentFilterError(), filterEx.Message);
            }
        }

        /// <summary>
        /// FileItem counterpart of ApplyTokensFromItem. It uses the same template, the same token
        /// order and the same dtUserName lookups. The differences are that it writes nothing to the
        /// log after substituting and wraps the Today token with ModifiedFilterPrefix.
        /// </summary>
        private void ApplyTokensFromRecord(FileItem rules)
        {
            try
            {
                useAlternateSelect = false;
                if (currentRow != null)
                {
                    currentRow.Delete();
                    currentRow = null;
                }

                if (exportTable != null)
                {
                    exportTable.Rows.Clear();
                }

                // The template is reloaded from itemRuleField so every item starts from
                // unsubstituted tokens.
                itemRuleValue = itemRuleField.ToString();

                if (itemRuleValue.Contains(Strings.NowToken()))
                {
                    useAlternateSelect = true;
                    if (ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                    {
                        migrateOnFallback = true;
                    }
                    DateTime filterDT;
                    if (rules.DateIsSet())
                    {
                        filterDT = rules.CreatedDateTime().AddSeconds(1);
                    }
                    else
                    {
                        filterDT = DateTime.MinValue;
                    }

                    // Created time plus one second in FilterDateFormat, or DateTime.MinValue when
                    // the item has no date, replaces every Now token.
                    itemRuleValue = itemRuleValue.Replace(Strings.NowToken(), Strings.FilterPrefix() + filterDT.ToString(Strings.FilterDateFormat()) + Strings.FilterSuffix());
                }

                if (itemRuleValue.Contains(Strings.UserNameToken()))
                {
                    DataRow[] drCollections = null;
                    string strUserNameValue = "";
                    string domainName = string.Empty;
                    useAlternateSelect = true;

                    // As in the DocumentFile version, the status is reset before DateIsSet decides
                    // whether a lookup happens.
                    rules.ResetStatus();

                    if (rules.DateIsSet())
                    {
                        drCollections = dtUserName.Select(Strings.UserNameSelectPrefix() + TokenEncoder.FormatHelper.QuoteFilterValue(rules.GetUserName()));
                        if (drCollections != null && drCollections.Length == 1)
                        {
                            object[] tempRow = drCollections[0].ItemArray;
                            strUserNameValue = tempRow[1].ToString();
                            domainName = tempRow[3].ToString();
                            // With a single match, iUserId takes the domain from column 3 and
                            // iDateTime takes column 1 parsed as a date. Both fields are left as
                            // they were when there is no single match.
                            iUserId = domainName;
                            DateTime.TryParse(strUserNameValue, out iDateTime);
                        }
                        else
                        {
                            DateTime dtDefault = DateTime.MinValue;
                            strUserNameValue = dtDefault.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtDefault = DateTime.MinValue;
                        strUserNameValue = dtDefault.ToString();
                    }

                    // The domain form is used only when the single matched row had a non-empty
                    // column 3; otherwise the value ends with UserNameFilterSuffix.
                    if (!string.IsNullOrEmpty(domainName))
                    {
                        itemRuleValue = itemRuleValue.Replace(Strings.UserNameToken(), Strings.FilterPrefix() + strUserNameValue + Strings.DomainNameSeparator() + domainName);
                    }
                    else
                    {
                        itemRuleValue = itemRuleValue.Replace(Strings.UserNameToken(), Strings.FilterPrefix() + strUserNameValue + Strings.UserNameFilterSuffix());
                    }
                }

                if (itemRuleValue.Contains(Strings.TodayToken()))
                {
                    useAlternateSelect = true;
                    if (ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                    {
                        migrateOnFallback = true;
                    }
                    DateTime filterDT;
                    if (rules.DateIsSet())
                    {
                        filterDT = rules.ModifiedDateTime().AddSeconds(1);
                    }
                    else
                    {
                        filterDT = DateTime.MinValue;
                    }
                    // Today uses the modified time plus one second, wrapped with
                    // ModifiedFilterPrefix and FilterSuffix.
                    itemRuleValue = itemRuleValue.Replace(Strings.TodayToken(), Strings.ModifiedFilterPrefix() + filterDT.ToString(Strings.FilterDateFormat()) + Strings.FilterSuffix());
                }

                if (itemRuleValue.Contains(Strings.ModifiedUserNameToken()))
                {
                    useAlternateSelect = true;
                    DataRow[] drCollections = null;
                    string strUserNameValue = "";

                    if (rules.DateIsSet())
                    {
                        drCollections = dtUserName.Select(Strings.UserNameSelectPrefix() + TokenEncoder.FormatHelper.QuoteFilterValue(rules.GetUserName()));
                        if (drCollections != null && drCollections.Length == 1)
                        {
                            object[] tempRow = drCollections[0].ItemArray;
                            strUserNameValue = tempRow[1].ToString();
                        }
                        else
                        {
                            DateTime dtDefault = DateTime.MinValue;
                            strUserNameValue = dtDefault.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtDefault = DateTime.MinValue;
                        strUserNameValue = dtDefault.ToString();
                    }

                    // Zero or several matches give the culture-formatted DateTime.MinValue text,
                    // as in the other lookups.
                    itemRuleValue = itemRuleValue.Replace(Strings.ModifiedUserNameToken(), Strings.ModifiedFilterPrefix() + strUserNameValue + Strings.FilterSuffix());
                }
            }
            catch (Exception filterEx)
            {
                // Failures are logged under FileFilterError, which tells them apart in the log
                // from the DocumentFile and folder versions.
                ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.FileFilterError(), filterEx.Message);
            }
        }

        /// <summary>
        /// Folder version for an ExportItem. It builds folderRuleValue from folderRuleField,
        /// leaving itemRuleValue untouched. Unlike the two item versions it never sets
        /// migrateOnFallback, never calls ResetStatus and takes no domain from the user lookup.
        /// </summary>
        private void ApplyTokensFromSnapshot(ExportItem rules)
        {
            try
            {
                useAlternateSelect = false;
                if (currentRow != null)
                {
                    currentRow.Delete();
                    currentRow = null;
                }

                if (exportTable != null)
                {
                    exportTable.Rows.Clear();
                }

                // Like the item versions, the folder template is re-read on each call so tokens
                // are substituted afresh for every folder.
                folderRuleValue = folderRuleField.ToString();

                if (folderRuleValue.Contains(Strings.NowToken()))
                {
                    useAlternateSelect = true;
                    DateTime filterDT;
                    if (rules.DateIsSet())
                    {
                        // Created time plus one second, or DateTime.MinValue when the folder has
                        // no date.
                        filterDT = rules.CreatedDateTime().AddSeconds(1);
                    }
                    else
                    {
                        filterDT = DateTime.MinValue;
                    }

                    folderRuleValue = folderRuleValue.Replace(Strings.FolderNowToken(), Strings.FilterPrefix() + filterDT.ToString(Strings.FilterDateFormat()) + Strings.FilterSuffix());
                }

                if (folderRuleValue.Contains(Strings.UserNameToken()))
                {
                    DataRow[] drCollections = null;
                    string strUserNameValue = string.Empty;
                    useAlternateSelect = true;

                    if (rules.DateIsSet())
                    {
                        // A single exact match in dtUserName supplies column 1; otherwise the
                        // culture-formatted DateTime.MinValue text is used.
                        drCollections = dtUserName.Select(Strings.UserNameSelectPrefix() + TokenEncoder.FormatHelper.QuoteFilterValue(rules.GetUserName()));
                        if (drCollections != null && drCollections.Length == 1)
                        {
                            object[] tempRow = drCollections[0].ItemArray;
                            strUserNameValue = tempRow[1].ToString();
                        }
                        else
                        {
                            DateTime dtDefault = DateTime.MinValue;
                            strUserNameValue = dtDefault.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtDefault = DateTime.MinValue;
                        strUserNameValue = dtDefault.ToString();
                    }

                    folderRuleValue = folderRuleValue.Replace(Strings.FolderUserNameToken(), Strings.FilterPrefix() + strUserNameValue + Strings.FilterSuffix());
                }

                if (folderRuleValue.Contains(Strings.TodayToken()))
                {
                    useAlternateSelect = true;
                    DateTime filterDT;
                    if (rules.DateIsSet())
                    {
                        // Modified time plus one second, so a folder modified at 12:00:00 gives a
                        // bound of 12:00:01.
                        filterDT = rules.ModifiedDateTime().AddSeconds(1);
                    }
                    else
                    {
                        filterDT = DateTime.MinValue;
                    }

                    folderRuleValue = folderRuleValue.Replace(Strings.FolderTodayToken(), Strings.ModifiedFilterPrefix() + filterDT.ToString(Strings.FilterDateFormat()) + Strings.FilterSuffix());
                }

                if (folderRuleValue.Contains(Strings.ModifiedUserNameToken()))
                {
                    useAlternateSelect = true;
                    DataRow[] drCollections = null;
                    string strUserNameValue = string.Empty;

                    if (rules.DateIsSet())
                    {
                        // Same lookup as the UserName branch; only column 1 of the single match is
                        // used.
                        drCollections = dtUserName.Select(Strings.UserNameSelectPrefix() + TokenEncoder.FormatHelper.QuoteFilterValue(rules.GetUserName()));
                        if (drCollections != null && drCollections.Length == 1)
                        {
                            object[] tempRow = drCollections[0].ItemArray;
                            strUserNameValue = tempRow[1].ToString();
                        }
                        else
                        {
                            DateTime dtDefault = DateTime.MinValue;
                            strUserNameValue = dtDefault.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtDefault = DateTime.MinValue;
                        strUserNameValue = dtDefault.ToString();
                    }

                    folderRuleValue = folderRuleValue.Replace(Strings.FolderModifiedUserNameToken(), Strings.ModifiedFilterPrefix() + strUserNameValue + Strings.FilterSuffix());
                }
            }
            catch (Exception filterEx)
            {
                // Logged under FolderFilterError. folderRuleValue may be partly substituted when
                // this runs.
                ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.FolderFilterError(), filterEx.Message);
            }
        }

        /// <summary>
        /// Copies a whole source row into the pending export row by position. It does nothing
        /// unless isRowFillEnabled is set and exportTable exists, and it creates currentRow on
        /// first use.
        /// </summary>
        private void CopyRowToExport(DataRow row)
        {
            if (isRowFillEnabled)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (currentRow == null)
                        {
                            // NewRow gives a row with exportTable's schema that is not yet part of
                            // the table's Rows collection.
                            currentRow = exportTable.NewRow();
                        }

                        // A null source row still leaves currentRow created, but its values are
                        // not changed.
                        if (row != null)
                        {
                            object[] itemArray = row.ItemArray;
                            // ItemArray assignment maps values by column index, not by name. A
                            // source row with more columns than exportTable makes the setter
                            // throw, and that is logged below.
                            currentRow.ItemArray = itemArray;
                        }
                    }
                }
                catch (Exception outputConfigEx)
                {
                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.CopyRowError(), outputConfigEx.Message);
                }
            }
        }

        /// <summary>
        /// Fills the fixed columns of the pending export row from one item's properties. Dates are
        /// written twice, as a local short date string and as the full value. Paths go to either
        /// the file or the folder column. User names have any domain prefix removed and are
        /// resolved to display form. Preassigned id and subject are each written to two columns.
        /// </summary>
        private void WriteExportRow(DateTime createdDate, DateTime modifiedDate, double fileSizeInKB, string itemPath, string itemParentURL, string metaDataValuesDescription, string metaDataValues, string fileName, string modifiedBy, string createdBy, string itemVersion, string preAssignedId, bool isFolder, string contentType, double fileSizeInBytes, string subject, string listItemID, string listViewID, string actualDocumentName)
        {
            // Both converted dates start at DateTime.MinValue and are set only inside the fill
            // path.
            DateTime converedCreatedDate = DateTime.MinValue;
            DateTime converedModifiedDate = DateTime.MinValue;

            if (isRowFillEnabled)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (currentRow == null)
                        {
                            currentRow = exportTable.NewRow();
                        }

                        // ToLocalTime converts UTC or unspecified-kind values to the machine's
                        // local time before the time part is dropped. For example, 23:30 UTC on a
                        // machine at UTC+2 becomes 01:30 the next day, so the date written is the
                        // following day.
                        converedCreatedDate = createdDate.ToLocalTime().Date;
                        converedModifiedDate = modifiedDate.ToLocalTime().Date;

                        // ToShortDateString formats with the current culture, while the matching
                        // DateTime column keeps the original unconverted value.
                        currentRow[Strings.CreatedDateColumn()] = converedCreatedDate.ToShortDateString();
                        currentRow[Strings.CreatedDateTimeColumn()] = createdDate;
                        currentRow[Strings.ModifiedDateColumn()] = converedModifiedDate.ToShortDateString();
                        currentRow[Strings.ModifiedDateTimeColumn()] = modifiedDate;
                        // The kilobyte size is stored as text produced by GetFileSizeInString, and
                        // the byte size is stored as the raw double.
                        currentRow[Strings.FileSizeInKBColumn()] = GetFileSizeInString(fileSizeInKB);
                        // Both path columns are blanked first, so a reused currentRow never keeps
                        // a path from an earlier item in the column the isFolder test does not
                        // set.
                        currentRow[Strings.FilePathColumn()] = string.Empty;
                        currentRow[Strings.FolderPathColumn()] = string.Empty;
                        currentRow[Strings.ContentTypeColumn()] = contentType;
                        currentRow[Strings.FileSizeInBytesColumn()] = fileSizeInBytes;

                        if (isFolder)
                        {
                            currentRow[Strings.FolderPathColumn()] = itemPath;
                        }
                        else
                        {
                            currentRow[Strings.FilePathColumn()] = itemPath;
                        }

                        currentRow[Strings.ItemParentUrlColumn()] = itemParentURL;

                        // Null or empty names skip resolution and are written as they are.
                        if (!string.IsNullOrEmpty(createdBy))
                        {
                            if (createdBy.Contains(Strings.Backslash()))
                            {
                                // Only the text after the first Backslash() separator is kept, so
                                // "abc" + separator + "def" becomes "def" before resolution.
                                createdBy = createdBy.Substring(createdBy.IndexOf(Strings.Backslash()) + 1);
                            }
                            // Resolution through GetUserNameFromBuiltInOrClaims is applied to the
                            // stripped name.
                            createdBy = FieldMappingSource.GetCommonManagement().GetUserNameFromBuiltInOrClaims(createdBy, UserNameQueryType.UserName);
                        }

                        if (!string.IsNullOrEmpty(modifiedBy))
                        {
                            if (modifiedBy.Contains(Strings.Backslash()))
                            {
                                modifiedBy = modifiedBy.Substring(modifiedBy.IndexOf(Strings.Backslash()) + 1);
                            }
                            modifiedBy = FieldMappingSource.GetCommonManagement().GetUserNameFromBuiltInOrClaims(modifiedBy, UserNameQueryType.UserName);
                        }

                        currentRow[Strings.CreatedByColumn()] = createdBy;
                        currentRow[Strings.ModifiedByColumn()] = modifiedBy;

                        currentRow[Strings.MetaDataDescriptionColumn()] = metaDataValuesDescription;
                        currentRow[Strings.MetaDataValuesColumn()] = metaDataValues;
                        currentRow[Strings.FileNameColumn()] = fileName;
                        currentRow[Strings.FileVersionColumn()] = itemVersion;
                        // Preassigned id and subject are each written to two separate columns,
                        // which must both exist in exportTable's schema.
                        currentRow[Strings.PreAssignedIdColumn()] = preAssignedId;
                        currentRow[Strings.SubjectColumn()] = subject;
                        currentRow[Strings.PreAssignedIdCopyColumn()] = preAssignedId;
                        currentRow[Strings.SubjectCopyColumn()] = subject;
                        currentRow[Strings.ListItemIdColumn()] = listItemID;
                        currentRow[Strings.ListViewIdColumn()] = listViewID;
                        currentRow[Strings.ActualDocumentNameColumn()] = actualDocumentName;
                    }
                }
                catch (Exception outputConfigEx)
                {
                    // Any failure, such as a column name missing from exportTable, is logged under
                    // RowModuleName. Columns already assigned before the failure keep their new
                    // values.
                    ExportLogger.GetLogger().WriteToLog(Strings.RowModuleName(), Strings.WriteRowError(), outputConfigEx.Message);
                }
            }
        }

        /// <summary>
        /// Writes each mapped column of a DocumentFile into the pending row. The column is named by
        /// the field name plus ColumnSuffix and holds a value converted by field type. Empty or
        /// unparseable values become DBNull. The field whose name equals DocumentFieldName is
        /// skipped.
        /// </summary>
        private void WriteFieldValues(DocumentFile row)
        {
            // These locals live outside the loops so both catch blocks can log the field name,
            // display name and value of the column being handled when the failure happened.
            DateTime modifiedDate = DateTime.MinValue;
            string fieldName = string.Empty;
            string displayName = string.Empty;
            string fieldValue = string.Empty;

            if (isRowFillEnabled)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (currentRow == null)
                        {
                            // The row is created on first use, as in the other writers, so this
                            // method can run before or after WriteExportRow for the same item.
                            currentRow = exportTable.NewRow();
                        }

                        foreach (FieldNameCollection item in ExportConfig.FieldNameCollection)
                        {
                            foreach (ColumnDefinition node in FieldMappingSource.GetFieldCollection())
                            {
                                // Each column has its own try, so one bad value is logged and
                                // skipped while the remaining columns are still written.
                                try
                                {
                                    if (node.FieldName() != Strings.DocumentFieldName())
                                    {
                                        fieldName = node.FieldName();
                                        displayName = node.DisplayName();
                                        // Convert.ToString turns a null value into string.Empty,
                                        // so the empty checks below treat a missing value and an
                                        // empty one alike.
                                        fieldValue = Convert.ToString(row.ItemColumnsValue()[fieldName]);
                                        if (node.FieldType() == Strings.DateTimeType())
                                        {

                                            // The text is read as UTC with invariant culture, then
                                            // the site's offset in minutes is subtracted before
                                            // the date is taken. For example, 01:30 UTC with an
                                            // offset of 120 becomes 23:30 of the previous day, so
                                            // the previous date is written.
                                            if (DateTime.TryParse(fieldValue, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out modifiedDate))
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = modifiedDate.AddMinutes(-SiteSettings.GetTimeZoneOffsetInMinutes()).ToShortDateString();
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.NumberType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                // double.Parse here uses the current culture. Text
                                                // that does not parse throws FormatException, which
                                                // the per-column catch logs, leaving this column
                                                // with whatever it held before.
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = Convert.ToDouble(double.Parse(fieldValue), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.CurrencyType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                // Currency values go through the same parse and the
                                                // same empty-to-DBNull rule as numbers.
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = Convert.ToDouble(double.Parse(fieldValue), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.BooleanType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                // Only an exact, case-sensitive match with YesValue
                                                // gives YesText; any other non-empty value is
                                                // written as NoText.
                                                if (fieldValue == Strings.YesValue())
                                                {
                                                    currentRow[node.FieldName() + Strings.ColumnSuffix()] = Strings.YesText();
                                                } 
                                                else
                                                {
                                                    currentRow[node.FieldName() + Strings.ColumnSuffix()] = Strings.NoText();
                                                }
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.UserType())
                                        {
                                            // User values lose the text up to the first
                                            // Backslash() separator, then are resolved. An empty
                                            // resolved name is written as DBNull.
                                            if (fieldValue.Contains(Strings.Backslash()))
                                            {
                                                fieldValue = fieldValue.Substring(fieldValue.IndexOf(Strings.Backslash()) + 1);
                                            }
                                            // fieldValue is replaced by the resolved name, so a
                                            // later log entry for this column shows the resolved
                                            // text rather than the raw one.
                                            fieldValue = FieldMappingSource.GetCommonManagement().GetUserNameFromBuiltInOrClaims(fieldValue, UserNameQueryType.UserName);
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = fieldValue;
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.UrlType() || node.FieldType() == Strings.ImageType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                // Non-empty URL and image values pass through
                                                // CamlUtil.AddImagePathProviders before they are
                                                // stored.
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = CamlUtil.AddImagePathProviders(fieldValue);
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else
                                        {
                                            // This test uses the raw value rather than fieldValue,
                                            // so a non-null value whose text is empty is written
                                            // as an empty string, not DBNull.
                                            if (row.ItemColumnsValue()[node.FieldName()] != null)
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = fieldValue;
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                    }
                                }
                                catch (Exception ioE)
                                {
                                    // Logged with the item's user name, the error and the column's
                                    // value and display name; the loop then moves to the next
                                    // column.
                                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.FieldValueError(), new object[]{row.GetUserName(), ioE.Message, fieldValue, displayName});
                                }
                            }
                        }
                    }
                }
                catch (Exception outputConfigEx)
                {
                    // Reached for failures outside the per-column try, such as reading the field
                    // collection. The logged field details are those of the last column reached.
                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.FieldRowError(), new object[]{row.GetUserName(), outputConfigEx.Message, fieldValue, displayName});
                }
            }
        }

        /// <summary>
        /// ExportItem counterpart of WriteFieldValues. It uses the same type rules and the same
        /// DBNull handling for empty values, but number, currency and other values are read again
        /// from the raw column value rather than from fieldValue.
        /// </summary>
        private void WriteFieldValuesFromSnapshot(ExportItem row)
        {
            DateTime modifiedDate = DateTime.MinValue;
            string fieldName = string.Empty;
            string displayName = string.Empty;
            string fieldValue = string.Empty;

            if (isRowFillEnabled)
            {
                try
                {
                    if (exportTable != null)
                    {
                        if (currentRow == null)
                        {
                            currentRow = exportTable.NewRow();
                        }

                        foreach (FieldNameCollection item in ExportConfig.FieldNameCollection)
                        {
                            foreach (ColumnDefinition node in FieldMappingSource.GetFieldCollection())
                            {
                                try
                                {
                                    if (node.FieldName() != Strings.DocumentFieldName())
                                    {
                                        fieldName = node.FieldName();
                                        displayName = node.DisplayName();
                                        fieldValue = Convert.ToString(row.ItemColumnsValue()[fieldName]);
                                        if (node.FieldType() == Strings.DateTimeType())
                                        {

                                            if (DateTime.TryParse(fieldValue, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out modifiedDate))
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = modifiedDate.AddMinutes(-SiteSettings.GetTimeZoneOffsetInMinutes()).ToShortDateString();
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.NumberType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                // Number values are parsed from the raw value's
                                                // ToString with the current culture.
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = Convert.ToDouble(double.Parse(row.ItemColumnsValue()[node.FieldName()].ToString()), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.CurrencyType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                // Currency values, unlike numbers here, are parsed
                                                // with InvariantCulture.
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = double.Parse(row.ItemColumnsValue()[node.FieldName()].ToString(), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.BooleanType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                if (fieldValue == Strings.YesValue())
                                                {
                                                    currentRow[node.FieldName() + Strings.ColumnSuffix()] = Strings.YesText();
                                                }
                                                else
                                                {
                                                    currentRow[node.FieldName() + Strings.ColumnSuffix()] = Strings.NoText();
                                                }
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.UserType())
                                        {
                                            if (fieldValue.Contains(Strings.Backslash()))
                                            {
                                                fieldValue = fieldValue.Substring(fieldValue.IndexOf(Strings.Backslash()) + 1);
                                            }
                                            fieldValue = FieldMappingSource.GetCommonManagement().GetUserNameFromBuiltInOrClaims(fieldValue, UserNameQueryType.UserName);
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = fieldValue;
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (node.FieldType() == Strings.UrlType() || node.FieldType() == Strings.ImageType())
                                        {
                                            if (!string.IsNullOrEmpty(fieldValue))
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = CamlUtil.AddImagePathProviders(fieldValue);
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                        else
                                        {
                                            if (row.ItemColumnsValue()[node.FieldName()] != null)
                                            {
                                                // Other types store the raw value's ToString; a null
                                                // raw value becomes DBNull.
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = row.ItemColumnsValue()[node.FieldName()].ToString();
                                            }
                                            else
                                            {
                                                currentRow[node.FieldName() + Strings.ColumnSuffix()] = DBNull.Value;
                                            }
                                        }
                                    }
                                }
                                catch (Exception ioE)
                                {
                                    // Logged under SnapshotFieldValueError, and the loop continues
                                    // with the next column.
                                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.SnapshotFieldValueError(), new object[]{row.GetUserName(), ioE.Message, fieldValue, displayName});
                                }
                            }
                        }
                    }
                }
                catch (Exception outputConfigEx)
                {
                    // Failures outside the per-column try are logged with the details of the last
                    // column reached, and the row keeps whatever had been written so far.
                    ExportLogger.GetLogger().WriteToLog(Strings.ModuleName(), Strings.SnapshotFieldRowError(), new object[]{row.GetUserName(), outputConfigEx.Message, fieldValue, displayName});
                }
            }
        }


        #endregion
    }
}
