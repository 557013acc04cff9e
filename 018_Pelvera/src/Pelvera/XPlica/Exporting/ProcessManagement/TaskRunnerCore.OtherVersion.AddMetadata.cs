/*
 * Builds the export metadata for one item at a time and fills date placeholders in a metadata
 * template string. The state is shared through instance fields: one pending `DataRow` (`row`)
 * shaped by `metadataTable`, the rewritten template (`docInfo` or `anythingDocInfo`), the
 * `hasChanges` flag and the `taskTable` lookup. A typical pass has three steps. An
 * `UpdateDateProperties*` method drops the previous row, empties the table and rewrites the
 * template. `Add`, `AddExportPairs` or an `AddMetadatas*` method then fills the row, creating it
 * with `NewRow` on first use. `ValidateMetadata` finally puts that single row into
 * `metadataTable`. Each method catches its own exceptions and writes them to the log instead of
 * throwing, and the `Add*` methods do nothing unless `pearPoint` is set.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    using System;
    using System.Collections;
    using System.Data;
    using System.Globalization;
    using Pelvera.Office.Application;
    using Pelvera.Office.SharePoint;
    using Pelvera.Office.SharePoint.Remoting.ListsManagement;
    using Pelvera.Office.SharePoint.Remoting.RequestManagement;
    using Pelvera.Office.SharePoint.Remoting.Utils;
    using Pelvera.XPlica;
    using Pelvera.XPlica.Exporting;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.GlobalPermissions.Administration;
    using Pelvera.XPlica.GlobalPermissions.Validation;

    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region UpdateDatePropertiesString
        /// <summary>
        /// Rewrites `docInfo` from `metadataString` for a file-system item by replacing each date
        /// placeholder found with an identifier, a value and `Boundaries.DateTimeEnd`. The two UTC
        /// placeholders take the item's own date plus one second, formatted with
        /// `Boundaries.DateFormat`. The two local placeholders take column 1 of the single
        /// `taskTable` row that matches the item's id. `hasChanges` ends true if any placeholder
        /// was found, so callers can tell whether the template needed rewriting for this item.
        /// </summary>
        private void UpdateDatePropertiesString(FileSystemExportItem item)
        {
            try
            {
                // Reset first so the flag reflects only this call, not whatever an earlier item
                // left behind.
                hasChanges = false;
                if (row != null)
                {
                    // Drops the pending row left by the previous item. Setting it to null makes
                    // the next `Add*` call build a fresh row through `NewRow` instead of
                    // overwriting stale values.
                    row.Delete();
                    row = null;
                }

                if (metadataTable != null)
                {
                    // Removes the row that an earlier `ValidateMetadata` call put into the table,
                    // so the table cannot carry one item's metadata into the next.
                    metadataTable.Rows.Clear();
                }

                // `docInfo` is rebuilt from the template on every call rather than from its
                // previous value, so placeholders replaced for an earlier item are present again
                // for this one.
                docInfo = metadataString.ToString();
                DateTime dt;
                string strCurrentFileDateToLocal;
                string strCreateDateToLocal;

                // `Contains` only decides whether to set `hasChanges`; the `Replace` below
                // substitutes every occurrence of the placeholder, not just the first.
                if (docInfo.Contains(Boundaries.CurrentFileDateToUtc))
                {
                    hasChanges = true;
                    if (item.HasItem())
                    {
                        // Adding one second shifts the exported time: 09:59:59 becomes 10:00:00,
                        // and 23:59:59 moves to 00:00:00 of the following day.
                        dt = item.GetFileModifiedDateToUtc().AddSeconds(1.0000);
                    }
                    else
                    {
                        // With no underlying item the placeholder is still replaced, using
                        // `DateTime.MinValue` formatted with the same pattern, so the output never
                        // keeps the raw placeholder.
                        dt = DateTime.MinValue;
                    }

                    // The result has the shape identifier + formatted date + end marker, and every
                    // copy of the placeholder in `docInfo` receives the same text.
                    docInfo = docInfo.Replace(Boundaries.CurrentFileDateToUtc, Boundaries.DateTimeFormatIdentifier + dt.ToString(Boundaries.DateFormat) + Boundaries.DateTimeEnd);
                }

                if (docInfo.Contains(Boundaries.CurrentFileDateToLocal))
                {
                    DataRow[] drcw = null;
                    hasChanges = true;
                    // `ResetStatus` is called only when the local-modified placeholder is present,
                    // and before `HasItem` is checked.
                    item.ResetStatus();
                    if (item.HasItem())
                    {
                        // The filter expression is the `TaskComment` prefix concatenated with the
                        // option text for the item id. `Select` returns every task row matching
                        // it.
                        drcw = taskTable.Select(Boundaries.TaskComment + TaskRunner.GetListItemIDOption(item.GetItemId()));

                        // Only an exact single match is used; zero matches, or several rows for
                        // the same id, fall back to the `DateTime.MinValue` text below.
                        if (drcw != null && drcw.Length == 1)
                        {
                            object[] actiaskItem = drcw[0].ItemArray;
                            // Column 1 of the task row is taken as plain text, without going
                            // through `Boundaries.DateFormat`, so its layout is whatever that
                            // column's `ToString` gives.
                            strCurrentFileDateToLocal = actiaskItem[1].ToString();
                        }
                        else
                        {
                            dt = DateTime.MinValue;
                            // `DateTime.MinValue.ToString()` uses the current thread culture, so
                            // this fallback text can differ between machines, unlike the UTC
                            // branch, which uses a fixed format.
                            strCurrentFileDateToLocal = dt.ToString();
                        }
                    }
                    else
                    {
                        dt = DateTime.MinValue;
                        strCurrentFileDateToLocal = dt.ToString();
                    }

                    docInfo = docInfo.Replace(Boundaries.CurrentFileDateToLocal, Boundaries.DateTimeFormatIdentifier + strCurrentFileDateToLocal + Boundaries.DateTimeEnd);
                }

                // The creation-date placeholders use `CreateDateFormatIdentifier` instead of
                // `DateTimeFormatIdentifier` but end with the same `DateTimeEnd` marker.
                if (docInfo.Contains(Boundaries.CreateDate))
                {
                    hasChanges = true;
                    if (item.HasItem())
                    {
                        // Same one-second shift as the modified date: a creation time of 12:00:00
                        // is written as 12:00:01.
                        dt = item.GetCreatedDateToUtc().AddSeconds(1.0000);
                    }
                    else
                    {
                        dt = DateTime.MinValue;
                    }

                    docInfo = docInfo.Replace(Boundaries.CreateDate, Boundaries.CreateDateFormatIdentifier + dt.ToString(Boundaries.DateFormat) + Boundaries.DateTimeEnd);
                }

                // Runs the same `taskTable` lookup and reads the same column 1 as the
                // local-modified block. For one item, both local placeholders therefore receive
                // identical text.
                if (docInfo.Contains(Boundaries.CreateDateLocal))
                {
                    hasChanges = true;
                    DataRow[] drcw1 = null;
                    if (item.HasItem())
                    {
                        drcw1 = taskTable.Select(Boundaries.TaskComment + TaskRunner.GetListItemIDOption(item.GetItemId()));

                        if (drcw1 != null && drcw1.Length == 1)
                        {
                            object[] actiaskItem = drcw1[0].ItemArray;
                            strCreateDateToLocal = actiaskItem[1].ToString();
                        }
                        else
                        {
                            // Culture-dependent fallback, as with the local-modified placeholder.
                            DateTime dtNow = DateTime.MinValue;
                            strCreateDateToLocal = dtNow.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtNow = DateTime.MinValue;
                        strCreateDateToLocal = dtNow.ToString();
                    }

                    docInfo = docInfo.Replace(Boundaries.CreateDateLocal, Boundaries.CreateDateFormatIdentifier + strCreateDateToLocal + Boundaries.DateTimeEnd);
                }
            }
            catch (Exception Ex)
            {
                // Failures are logged and swallowed. `docInfo` keeps the replacements made before
                // the exception, and `hasChanges` may already be true.
                Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_REPLACEDATES, Ex.Message);
            }
        }
        #endregion

        #region UpdateDatePropertiesAnythingString
        /// <summary>
        /// Does the same reset and placeholder rewrite as the file-system version, but for an
        /// `AnythingExportItem`, reading `anythingMetadataString` and writing `anythingDocInfo`.
        /// The row, the table and `hasChanges` are the same shared fields, so calling either
        /// version discards the other's pending row.
        /// </summary>
        private void UpdateDatePropertiesAnythingString(AnythingExportItem item)
        {
            try
            {
                // Shared with the file-system version, so this reset also clears a flag set by it.
                hasChanges = false;
                if (row != null)
                {
                    // Same release of the pending row as in the file-system path; the next `Add*`
                    // call starts a new row.
                    row.Delete();
                    row = null;
                }

                if (metadataTable != null)
                {
                    metadataTable.Rows.Clear();
                }

                // Rebuilt from the template each call, so every item starts from unreplaced
                // placeholders.
                anythingDocInfo = anythingMetadataString.ToString();
                DateTime dt;
                string strCurrentFileDateToLocal;
                string strCreateDateToLocal;
                if (anythingDocInfo.Contains(Boundaries.CurrentFileDateToUtc))
                {
                    hasChanges = true;
                    if (item.HasItem())
                    {
                        // One second is added, so 08:30:59 is written as 08:31:00.
                        dt = item.GetFileModifiedDateToUtc().AddSeconds(1.0000);
                    }
                    else
                    {
                        // `DateTime.MinValue` is formatted with `Boundaries.DateFormat` when there
                        // is no underlying item.
                        dt = DateTime.MinValue;
                    }

                    anythingDocInfo = anythingDocInfo.Replace(Boundaries.x_anythingCurrentFileDateToUtc, Boundaries.DateTimeFormatIdentifier + dt.ToString(Boundaries.DateFormat) + Boundaries.DateTimeEnd);
                }

                if (anythingDocInfo.Contains(Boundaries.CurrentFileDateToLocal))
                {
                    DataRow[] taskItem = null;
                    hasChanges = true;
                    // As in the file-system path, `ResetStatus` runs only when this placeholder is
                    // found, and before `HasItem`.
                    item.ResetStatus();
                    if (item.HasItem())
                    {
                        taskItem = taskTable.Select(Boundaries.TaskComment + TaskRunner.GetListItemIDOption(item.GetItemId()));

                        // Only a single matching task row is used; any other count falls back to
                        // the culture-formatted `MinValue` text.
                        if (taskItem != null && taskItem.Length == 1)
                        {
                            object[] actiaskItem = taskItem[0].ItemArray;
                            // Column 1 of the task row, taken as text without reformatting.
                            strCurrentFileDateToLocal = actiaskItem[1].ToString();
                        }
                        else
                        {
                            dt = DateTime.MinValue;
                            strCurrentFileDateToLocal = dt.ToString();
                        }
                    }
                    else
                    {
                        dt = DateTime.MinValue;
                        strCurrentFileDateToLocal = dt.ToString();
                    }

                    anythingDocInfo = anythingDocInfo.Replace(Boundaries.x_anythingCurrentFileDateToLocal, Boundaries.DateTimeFormatIdentifier + strCurrentFileDateToLocal + Boundaries.DateTimeEnd);
                }

                if (anythingDocInfo.Contains(Boundaries.CreateDate))
                {
                    hasChanges = true;
                    if (item.HasItem())
                    {
                        // Creation time plus one second, for example 07:00:00 becomes 07:00:01.
                        dt = item.GetCreatedDateToUtc().AddSeconds(1.0000);
                    }
                    else
                    {
                        dt = DateTime.MinValue;
                    }

                    anythingDocInfo = anythingDocInfo.Replace(Boundaries.x_anythingCreateDate, Boundaries.CreateDateFormatIdentifier + dt.ToString(Boundaries.DateFormat) + Boundaries.DateTimeEnd);
                }

                if (anythingDocInfo.Contains(Boundaries.CreateDateLocal))
                {
                    hasChanges = true;
                    DataRow[] taskItem = null;
                    if (item.HasItem())
                    {
                        // Same lookup and column as the local-modified block, so both local values
                        // come from the same task row.
                        taskItem = taskTable.Select(Boundaries.TaskComment + TaskRunner.GetListItemIDOption(item.GetItemId()));

                        if (taskItem != null && taskItem.Length == 1)
                        {
                            object[] actiaskItem = taskItem[0].ItemArray;
                            strCreateDateToLocal = actiaskItem[1].ToString();
                        }
                        else
                        {
                            DateTime dtNow = DateTime.MinValue;
                            strCreateDateToLocal = dtNow.ToString();
                        }
                    }
                    else
                    {
                        DateTime dtNow = DateTime.MinValue;
                        strCreateDateToLocal = dtNow.ToString();
                    }

                    anythingDocInfo = anythingDocInfo.Replace(Boundaries.x_anythingCreateDateLocal, Boundaries.CreateDateFormatIdentifier + strCreateDateToLocal + Boundaries.DateTimeEnd);
                }
            }
            catch (Exception Ex)
            {
                // Logged with its own message key so failures here can be told apart from the
                // file-system version.
                Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_REPLACEDATES_E, Ex.Message);
            }
        }
        #endregion

        #region Add
        /// <summary>
        /// Copies every value of `cw` into the pending row by position. `cw` must therefore have
        /// the same column count and order as `metadataTable`. If `cw` is null, the row is still
        /// created but stays empty.
        /// </summary>
        private void Add(DataRow cw)
        {
            if (pearPoint)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (row == null)
                        {
                            // `NewRow` gives a row with the table's schema that is not yet in the
                            // table; it only enters the table when `ValidateMetadata` adds it.
                            row = metadataTable.NewRow();
                        }

                        if (cw != null)
                        {
                            object[] actiaskItem = cw.ItemArray;
                            // Assigning `ItemArray` overwrites columns in order. An array longer
                            // than the table's column count throws, and the exception is caught
                            // and logged below.
                            row.ItemArray = actiaskItem;
                        }
                    }
                }
                catch (Exception Ex)
                {
                    Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_ADDDOCPAIRS, Ex.Message);
                }
            }
        }
        #endregion

        #region AddExportPairs
        /// <summary>
        /// Writes the fixed export columns of the pending row from the supplied values, creating
        /// the row on first use. Dates are stored twice: as a local short date for display and as
        /// the original UTC value. User names are reduced to display names through the data-access
        /// client.
        /// </summary>
        private void AddExportPairs(DateTime CreatedDateToUtc, DateTime CurrentFileDateToUtc, double FileSize, string responsibleUserName, string docLink, string path, string fileName, string docType, string modifiedBy, string owner, string workspace, string workspaceUrl, bool status, string listItemID, double ID, string version, string listSiteID, string sendToName, string amxPath)
        {
            DateTime createDate = DateTime.MinValue;
            DateTime curentFileDate = DateTime.MinValue;
            if (pearPoint)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (row == null)
                        {
                            row = metadataTable.NewRow();
                        }

                        // Converts to the machine's local time and keeps only the date. For
                        // example, 23:30 UTC at an offset of +02:00 is 01:30 local, so the
                        // displayed date is the following day.
                        createDate = CreatedDateToUtc.ToLocalTime().Date;
                        curentFileDate = CurrentFileDateToUtc.ToLocalTime().Date;
                        // `ToShortDateString` follows the current culture, while the UTC column on
                        // the next line keeps the full `DateTime` value.
                        row[Boundaries.CREATEDDATE] = createDate.ToShortDateString();
                        row[Boundaries.CREATEDDATETOUTC] = CreatedDateToUtc;
                        row[Boundaries.LAST_MODIFIED_DATE] = curentFileDate.ToShortDateString();
                        row[Boundaries.LAST_MODIFIED_DATETOUTC] = CurrentFileDateToUtc;
                        // The size column receives the result of `InKiloBytes`, not the raw
                        // `FileSize` argument.
                        row[Boundaries.FILESIZE] = InKiloBytes(FileSize);
                        // Both note columns are emptied before `status` picks one of them, so the
                        // unchosen column is blank even when the row still holds values from an
                        // earlier call.
                        row[Boundaries.METADATAPALETTENOTE] = string.Empty;
                        row[Boundaries.METADATAPALETTENOTE_SENDTO] = string.Empty;
                        row[Boundaries.LISTITEMID] = listItemID;
                        row[Boundaries.LISTDOCUMENTID] = ID;
                        // When `status` is true the responsible user goes to the send-to note;
                        // otherwise the name goes to the plain note.
                        if (status)
                        {
                            row[Boundaries.METADATAPALETTENOTE_SENDTO] = responsibleUserName;
                        }
                        else
                        {
                            row[Boundaries.METADATAPALETTENOTE] = responsibleUserName;
                        }

                        row[Boundaries.DOCLINK] = docLink;

                        // When the claims prefix appears, the owner text is cut to start one
                        // character after where the prefix is first found, and everything before
                        // it is dropped.
                        if (owner.Contains(Constants.SharePointClaimsPrefix))
                        {
                            owner = owner.Substring(owner.IndexOf(Constants.SharePointClaimsPrefix) + 1);
                        }

                        // The trimmed text is passed to `GetFormattedUserName` with `NameOnly`;
                        // the formatted result is what gets stored.
                        owner = dataAccess.GetClient().GetFormattedUserName(owner, UserNameQueryType.NameOnly);

                        if (modifiedBy.Contains(Constants.SharePointClaimsPrefix))
                        {
                            // Same cut as for the owner, applied to the modifying user.
                            modifiedBy = modifiedBy.Substring(modifiedBy.IndexOf(Constants.SharePointClaimsPrefix) + 1);
                        }

                        modifiedBy = dataAccess.GetClient().GetFormattedUserName(modifiedBy, UserNameQueryType.NameOnly);
                        row[Boundaries.OWNER] = owner;
                        row[Boundaries.LASTMODBY] = modifiedBy;
                        row[Boundaries.PATH] = path;
                        row[Boundaries.FILENAME] = fileName;
                        row[Boundaries.DOCTYPE] = docType;
                        row[Boundaries.WORKSPACE] = workspace;
                        row[Boundaries.WORKSPACEURL] = workspaceUrl;
                        row[Boundaries.VERSION] = version;
                        row[Boundaries.LISTSITEID] = listSiteID;
                        row[Boundaries.SENDTONAME] = sendToName;
                        row[Boundaries.AMXFILENAME] = amxPath;
                    }
                }
                catch (Exception Ex)
                {
                    // Logged under `MODULE_EXPORTING` rather than the task runner module. Columns
                    // written before the failure stay in the row.
                    Context.GetLogViewerClient().WriteToLog(Messages.MODULE_EXPORTING, Messages.ERR_ADDEXPORTPAIRS, Ex.Message);
                }
            }
        }
        #endregion

        #region AddMetadatas
        /// <summary>
        /// Fills one column per metadata rule from `dataAccess.GetMetadataRules()` for a list item,
        /// skipping the `ID` field. Each value is read from the item's properties by field name,
        /// converted according to the rule's field type, and written to column field name +
        /// `Constants.ColumnName`. Missing or empty values become `DBNull`.
        /// </summary>
        private void AddMetadatas(ListExportItem anyItem)
        {
            DateTime dt = DateTime.MinValue;
            string propertyname = string.Empty;
            string propertyvalue = string.Empty;

            if (pearPoint)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        // Reuses a row started by an earlier `Add*` call in the same pass, so
                        // these columns are added to the fixed ones instead of replacing them.
                        if (row == null)
                        {
                            row = metadataTable.NewRow();
                        }

                        // The inner pass runs once for each entry of
                        // `serializeFields.FieldNameCollection`. When that collection is empty, no
                        // metadata column is written.
                        foreach (FieldNameCollection item in serializeFields.FieldNameCollection)
                        {
                            foreach (AnythingMetadataRule mdExportPair in (CollectionBase)dataAccess.GetMetadataRules())
                            {
                                // The `ID` rule is skipped here; the id reaches the row through
                                // the `LISTDOCUMENTID` column in `AddExportPairs`.
                                if (mdExportPair.GetFieldName() != Constants.ID)
                                {
                                    propertyname = mdExportPair.GetFieldName();
                                    // `Convert.ToString` turns a missing (null) property into an
                                    // empty string, which is what sends absent values to the
                                    // `DBNull` branches below.
                                    propertyvalue = Convert.ToString(anyItem.GetProperties()[propertyname]);

                                    if (mdExportPair.GetFieldType() == Constants.FieldTypeDateTime)
                                    {
                                        // The text is parsed with the invariant culture and
                                        // treated as UTC, then shifted by the configured offset in
                                        // minutes. With an offset of 120, 01:00 UTC becomes 23:00
                                        // of the previous day, and only that day is written, as a
                                        // culture-formatted short date.
                                        if (DateTime.TryParse(propertyvalue, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dt))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = dt.AddMinutes(-exportSettings.GetUtcOffset()).ToShortDateString();
                                        }
                                        else
                                        {
                                            // Empty or unparseable text leaves the cell as
                                            // `DBNull`.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeInteger)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // `double.Parse` uses the current culture. Non-empty
                                            // text that is not a number throws, and the outer
                                            // catch then stops the whole loop, so later columns
                                            // keep their previous contents.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = Convert.ToDouble(double.Parse(propertyvalue));
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeNumber)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Number fields are parsed exactly as integer fields
                                            // here and stored as `double`.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = Convert.ToDouble(double.Parse(propertyvalue));
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeBoolean)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Only text equal to `Constants.DBTrue` becomes the
                                            // yes value; any other non-empty text, including other
                                            // spellings of true, becomes the no value.
                                            if (propertyvalue == Constants.DBTrue)
                                            {
                                                row[mdExportPair.GetFieldName() + Constants.ColumnName] = Constants.BoleanYes;
                                            }
                                            else
                                            {
                                                row[mdExportPair.GetFieldName() + Constants.ColumnName] = Constants.BooleanNO;
                                            }
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeUser)
                                    {
                                        // Claims-style user text is cut one character after the
                                        // prefix starts, as in `AddExportPairs`, before being
                                        // formatted.
                                        if (propertyvalue.Contains(Constants.SharePointClaimsPrefix))
                                        {
                                            propertyvalue = propertyvalue.Substring(propertyvalue.IndexOf(Constants.SharePointClaimsPrefix) + 1);
                                        }

                                        propertyvalue = dataAccess.GetClient().GetFormattedUserName(propertyvalue, UserNameQueryType.NameOnly);

                                        // An empty formatted name is stored as `DBNull` rather
                                        // than an empty string.
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = propertyvalue;
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeMultiChoice || mdExportPair.GetFieldType() == Constants.FieldTypeMultiLookup)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Multi-choice and multi-lookup text is passed through
                                            // `TypeHandler.GetMultiTypePropertyValue` before
                                            // storing.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = TypeHandler.GetMultiTypePropertyValue(propertyvalue);
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (anyItem.GetProperties()[mdExportPair.GetFieldName()] != null)
                                    {
                                        row[mdExportPair.GetFieldName() + Constants.ColumnName] = propertyvalue;
                                    }
                                    else
                                    {
                                        row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception Ex)
                {
                    Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_ADDMETADATA_E, Ex.Message);
                }
            }
        }
        #endregion

        #region AddMetadatasAnything
        /// <summary>
        /// Fills the same per-rule columns as `AddMetadatas`, but for an `AnythingExportItem`, and
        /// the rules come from `exportSettings.GetMetadataRules()` instead of `dataAccess`. Integer
        /// and number values are parsed from the raw property's `ToString()` text rather than the
        /// converted string.
        /// </summary>
        private void AddMetadatasAnything(AnythingExportItem anyItem)
        {
            DateTime dt = DateTime.MinValue;
            string propertyname = string.Empty;
            string propertyvalue = string.Empty;

            if (pearPoint)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (row == null)
                        {
                            row = metadataTable.NewRow();
                        }

                        // The number of passes equals the number of entries in
                        // `serializeFields.FieldNameCollection`; an empty collection writes
                        // nothing.
                        foreach (FieldNameCollection item in serializeFields.FieldNameCollection)
                        {
                            foreach (AnythingMetadataRule mdExportPair in (CollectionBase)exportSettings.GetMetadataRules())
                            {
                                if (mdExportPair.GetFieldName() != Constants.ID)
                                {
                                    propertyname = mdExportPair.GetFieldName();
                                    propertyvalue = Convert.ToString(anyItem.GetProperties()[propertyname]);

                                    if (mdExportPair.GetFieldType() == Constants.FieldTypeDateTime)
                                    {
                                        // Invariant-culture parse as UTC, then the configured
                                        // minute offset is subtracted before only the date is
                                        // kept.
                                        if (DateTime.TryParse(propertyvalue, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dt))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = dt.AddMinutes(-exportSettings.GetUtcOffset()).ToShortDateString();
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeInteger)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Integer fields are stored as `double` here, so 3 is
                                            // written as 3.0 and 2.5 stays 2.5.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = Convert.ToDouble(double.Parse(anyItem.GetProperties()[mdExportPair.GetFieldName()].ToString()));
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeNumber)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // A non-numeric value throws `FormatException`, which
                                            // ends the loop through the outer catch.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = double.Parse(anyItem.GetProperties()[mdExportPair.GetFieldName()].ToString());
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeBoolean)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Exact comparison with `Constants.DBTrue`; anything
                                            // else non-empty maps to the no value.
                                            if (propertyvalue == Constants.DBTrue)
                                            {
                                                row[mdExportPair.GetFieldName() + Constants.ColumnName] = Constants.BoleanYes;
                                            }
                                            else
                                            {
                                                row[mdExportPair.GetFieldName() + Constants.ColumnName] = Constants.BooleanNO;
                                            }
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeUser)
                                    {
                                        // User values are cut after the claims prefix and then
                                        // formatted, and an empty result becomes `DBNull`.
                                        if (propertyvalue.Contains(Constants.SharePointClaimsPrefix))
                                        {
                                            propertyvalue = propertyvalue.Substring(propertyvalue.IndexOf(Constants.SharePointClaimsPrefix) + 1);
                                        }

                                        propertyvalue = dataAccess.GetClient().GetFormattedUserName(propertyvalue, UserNameQueryType.NameOnly);

                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = propertyvalue;
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeMultiChoice || mdExportPair.GetFieldType() == Constants.FieldTypeMultiLookup)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = TypeHandler.GetMultiTypePropertyValue(propertyvalue);
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (anyItem.GetProperties()[mdExportPair.GetFieldName()] != null)
                                    {
                                        // The raw property's own `ToString()` is stored for field
                                        // types not handled above.
                                        row[mdExportPair.GetFieldName() + Constants.ColumnName] = anyItem.GetProperties()[mdExportPair.GetFieldName()].ToString();
                                    }
                                    else
                                    {
                                        row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception Ex)
                {
                    // Logged with its own message key; the row keeps whatever columns were written
                    // before the failure.
                    Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_ADDMETADATASANY_E, Ex.Message);
                }
            }
        }
        #endregion

        #region AddMetadatasFileSystem
        /// <summary>
        /// Fills the per-rule columns for a file-system item, using the rules from
        /// `dataAccess.GetMetadataRules()`. It follows the same type-by-type conversion as
        /// `AddMetadatas`, except integer fields are stored as `Int32` and the error log names the
        /// item id.
        /// </summary>
        private void AddMetadatasFileSystem(FileSystemExportItem internalItem)
        {
            DateTime dt = DateTime.MinValue;
            string propertyname = string.Empty;
            string propertyvalue = string.Empty;

            if (pearPoint)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (row == null)
                        {
                            row = metadataTable.NewRow();
                        }

                        // The pass repeats once per entry of `serializeFields.FieldNameCollection`
                        // and writes nothing when that collection is empty.
                        foreach (FieldNameCollection item in serializeFields.FieldNameCollection)
                        {
                            foreach (AnythingMetadataRule mdExportPair in (CollectionBase)dataAccess.GetMetadataRules())
                            {
                                if (mdExportPair.GetFieldName() != Constants.ID)
                                {
                                    propertyname = mdExportPair.GetFieldName();
                                    propertyvalue = Convert.ToString(internalItem.GetProperties()[propertyname]);

                                    if (mdExportPair.GetFieldType() == Constants.FieldTypeDateTime)
                                    {
                                        // Parsed as UTC with the invariant culture, shifted back
                                        // by `GetUtcOffset()` minutes, and written as a short date
                                        // in the current culture.
                                        if (DateTime.TryParse(propertyvalue, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dt))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = dt.AddMinutes(-exportSettings.GetUtcOffset()).ToShortDateString();
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeInteger)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // `Convert.ToInt32` rounds half to even after parsing,
                                            // so 2.5 is stored as 2, 3.5 as 4, and 2.4 as 2.
                                            // Values beyond the `Int32` range throw and stop the
                                            // loop.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = Convert.ToInt32(double.Parse(internalItem.GetProperties()[mdExportPair.GetFieldName()].ToString()));
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeNumber)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Number fields keep their fractional part as
                                            // `double`.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = double.Parse(internalItem.GetProperties()[mdExportPair.GetFieldName()].ToString());
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeBoolean)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Only an exact match with `Constants.DBTrue` maps to
                                            // yes.
                                            if (propertyvalue == Constants.DBTrue)
                                            {
                                                row[mdExportPair.GetFieldName() + Constants.ColumnName] = Constants.BoleanYes;
                                            }
                                            else
                                            {
                                                row[mdExportPair.GetFieldName() + Constants.ColumnName] = Constants.BooleanNO;
                                            }
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeUser)
                                    {
                                        if (propertyvalue.Contains(Constants.SharePointClaimsPrefix))
                                        {
                                            propertyvalue = propertyvalue.Substring(propertyvalue.IndexOf(Constants.SharePointClaimsPrefix) + 1);
                                        }

                                        // The name left after removing the claims prefix is
                                        // resolved to a display name; an empty result becomes
                                        // `DBNull`.
                                        propertyvalue = dataAccess.GetClient().GetFormattedUserName(propertyvalue, UserNameQueryType.NameOnly);

                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = propertyvalue;
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (mdExportPair.GetFieldType() == Constants.FieldTypeMultiChoice || mdExportPair.GetFieldType() == Constants.FieldTypeMultiLookup)
                                    {
                                        if (!string.IsNullOrEmpty(propertyvalue))
                                        {
                                            // Multi-value text is normalised through `TypeHandler`
                                            // before storing.
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = TypeHandler.GetMultiTypePropertyValue(propertyvalue);
                                        }
                                        else
                                        {
                                            row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                        }
                                    }
                                    else if (internalItem.GetProperties()[mdExportPair.GetFieldName()] != null)
                                    {
                                        // Fallback for other field types: the raw property's text,
                                        // or `DBNull` when the property is absent.
                                        row[mdExportPair.GetFieldName() + Constants.ColumnName] = internalItem.GetProperties()[mdExportPair.GetFieldName()].ToString();
                                    }
                                    else
                                    {
                                        row[mdExportPair.GetFieldName() + Constants.ColumnName] = DBNull.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception Ex)
                {
                    // The message includes the item id followed by `ERR_DOCUMENTROUTING_TEXT`, so
                    // a failure can be traced to the item being processed.
                    Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_ADDMETADATASFF_E, internalItem.GetItemId() + Constants.ERR_DOCUMENTROUTING_TEXT + Ex.Message);
                }
            }
        }
        #endregion

        #region ValidateMetadata
        /// <summary>
        /// Moves the pending row into metadataTable so it can be checked. The table is cleared
        /// first, so it only ever holds the current row. Returns Satisfied when the move succeeds,
        /// and ErrorOccurred when there is no table or the move fails.
        /// </summary>
        private MetadataRuleValidationResult ValidateMetadata(out string errmessage)
        {
            MetadataRuleValidationResult Result = MetadataRuleValidationResult.ErrorOccurred;
            errmessage = string.Empty;

            if (metadataTable != null)
            {
                try
                {
                    // Clearing first also removes rows that an `UpdateDateProperties*` call did
                    // not already clear.
                    metadataTable.Rows.Clear();

                    // When no `Add*` method created a row, the table is left empty and the result
                    // is still `Satisfied`.
                    if (row != null)
                    {
                        metadataTable.Rows.Add(row);
                        // `AcceptChanges` commits the newly added row so it is held in the table
                        // as unchanged data rather than as a pending insertion.
                        row.AcceptChanges();
                    }
                    Result = MetadataRuleValidationResult.Satisfied;
                }
                catch (Exception Ex)
                {
                    Result = MetadataRuleValidationResult.ErrorOccurred;
                    // The returned message is the fixed prefix plus the exception text; the same
                    // failure is also written to the log with `processType`.
                    errmessage = Messages.ERR_INVALIDMETADATABASERULETOTABLE + Ex.Message;
                    Context.GetLogViewerClient().WriteToLog(Constants.TaskRunnerModule, Messages.ERR_METADATATABLE, Ex.Message, processType);
                }
            }

            // Result is still ErrorOccurred when metadataTable is null.
            return Result;
        }
        #endregion
    }
}
