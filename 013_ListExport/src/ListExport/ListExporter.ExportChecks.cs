/*
 * Decides, for each list, folder, list item or file being exported, whether it passes the
 * configured metadata rules. Each ShouldExport method loads the object's details into shared
 * fields and fills the single shared metadataRow with system columns through FillRowFields.
 * Folders, items and files also get user-chosen columns through a FillMetadataColumns variant.
 * EvaluateRuleCondition then runs the rule as a DataTable filter against metadataTable holding
 * only that row. Folder conditions first have date tokens replaced by ReplaceDateTokens, which
 * also discards the previous row, so it must run before the row is filled. The Satisfied or
 * NotSatisfied result is then matched against the ExportIfRuleSatisfied setting to choose the
 * return value.
 */
using System;
using System.Data;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        /// <summary>
        /// This function perform the runtime string variable substitution
        /// </summary>
        private void ReplaceDateTokens(RemoteSiteModel.ExportItemInfo item)
        {
            // Rebuilds resolvedFolderCondition from folderCondition on every call, so tokens are
            // replaced fresh for each folder rather than on text already resolved for an earlier
            // one. Any exception is logged, leaving hasDateTokens and resolvedFolderCondition as
            // far as they had got.
            try
            {
                // hasDateTokens is read later by EvaluateRuleCondition to choose between the raw
                // and the resolved condition; it becomes true as soon as any of the four tokens is
                // found.
                hasDateTokens = false;
                // Drops the row left by an earlier object and empties metadataTable. This must run
                // before FillRowFields and FillMetadataColumns build the new row; calling it
                // afterwards would throw away the freshly filled values.
                if (metadataRow != null)
                {
                    metadataRow.Delete();
                    metadataRow = null;
                }
                if (metadataTable != null)
                {
                    // Removes any row that EvaluateRuleCondition added to the table for the
                    // previous object.
                    metadataTable.Rows.Clear();
                }

                // Starts from the configured condition text; the four Contains checks below each
                // run against the string as already replaced by the checks before them.
                resolvedFolderCondition = folderCondition.ToString();
                DateTime createdDate;

                // Created-date token: replaced by the ReadText1652 prefix, the item's creation
                // time plus one second in the ReadDateFormat layout, and ReadTokenDelimiter. For
                // example, a creation time of 09:15:30 is formatted as 09:15:31. When the item is
                // not available, DateTime.MinValue is formatted instead.
                if (resolvedFolderCondition.Contains(StringTable.ReadText1642()))
                {
                    hasDateTokens = true;
                    if (item.IsAvailable())
                    {
                        createdDate = item.GetCreated().AddSeconds(1d);
                    }
                    else
                    {
                        createdDate = DateTime.MinValue;
                    }
                    resolvedFolderCondition = resolvedFolderCondition.Replace(StringTable.ReadText1642(), StringTable.ReadText1652() + createdDate.ToString(StringTable.ReadDateFormat()) + StringTable.ReadTokenDelimiter());
                }

                DateTime modifiedDate;
                string parentCreated;
                // Parent-created token: the item's parent is looked up in parentFolderTable with a
                // filter made of the ReadText1672 text and the escaped parent name. The second
                // column of the single matching row is then inserted as text.
                if (resolvedFolderCondition.Contains(StringTable.ReadText1662()))
                {
                    DataRow[] parentRows = null;
                    hasDateTokens = true;
                    // ResetStatus is called before IsAvailable only in this branch; the other
                    // three token branches test IsAvailable directly.
                    item.ResetStatus();

                    if (item.IsAvailable())
                    {
                        // The parent name goes through FilterFormatter.Escape before it is
                        // appended to the ReadText1672 filter text.
                        parentRows = parentFolderTable.Select(StringTable.ReadText1672() + CryptoHelper.FilterFormatter.Escape(item.GetParentName()));
                        // Exactly one matching row is required; zero matches or several matches
                        // fall back to DateTime.MinValue.
                        if (parentRows != null && parentRows.Length == 1)
                        {
                            var values = parentRows[0].ItemArray;
                            // values[1] is inserted through ToString as it stands, not reformatted
                            // with ReadDateFormat.
                            parentCreated = values[1].ToString();

                        }
                        else
                        {
                            DateTime minDate = DateTime.MinValue;
                            // DateTime.MinValue.ToString() follows the current culture's default
                            // date and time pattern, unlike the created and modified branches,
                            // which format with ReadDateFormat.
                            parentCreated = minDate.ToString();
                        }
                    }
                    else
                    {
                        DateTime minDate = DateTime.MinValue;
                        parentCreated = minDate.ToString();
                    }
                    // Uses the same ReadText1652 prefix as the created-date token, followed by the
                    // parent value and ReadTokenDelimiter.
                    resolvedFolderCondition = resolvedFolderCondition.Replace(StringTable.ReadText1662(), StringTable.ReadText1652() + parentCreated + StringTable.ReadTokenDelimiter());
                }

                // Modified-date token: built like the created-date token, but with the modified
                // time plus one second and the ReadText1692 prefix. For example, 17:00:59 becomes
                // 17:01:00 before formatting.
                if (resolvedFolderCondition.Contains(StringTable.ReadText1682()))
                {
                    hasDateTokens = true;
                    if (item.IsAvailable())
                    {
                        modifiedDate = item.GetModified().AddSeconds(1d);
                    }
                    else
                    {
                        modifiedDate = DateTime.MinValue;
                    }
                    resolvedFolderCondition = resolvedFolderCondition.Replace(StringTable.ReadText1682(), StringTable.ReadText1692() + modifiedDate.ToString(StringTable.ReadDateFormat()) + StringTable.ReadTokenDelimiter());
                }

                // The ReadText1702 token repeats the parent lookup above and inserts the same
                // parent value. It uses the ReadText1692 prefix shared with the modified-date
                // token.
                if (resolvedFolderCondition.Contains(StringTable.ReadText1702()))
                {
                    hasDateTokens = true;
                    if (item.IsAvailable())
                    {
                        var parentRows = parentFolderTable.Select(StringTable.ReadText1672() + CryptoHelper.FilterFormatter.Escape(item.GetParentName()));
                        if (parentRows != null && parentRows.Length == 1)
                        {
                            var values = parentRows[0].ItemArray;
                            parentCreated = values[1].ToString();

                        }
                        else
                        {
                            DateTime minDate = DateTime.MinValue;
                            parentCreated = minDate.ToString();
                        }
                    }
                    else
                    {
                        DateTime minDate = DateTime.MinValue;
                        parentCreated = minDate.ToString();
                    }

                    resolvedFolderCondition = resolvedFolderCondition.Replace(StringTable.ReadText1702(), StringTable.ReadText1692() + parentCreated + StringTable.ReadTokenDelimiter());
                }
            }
            catch (Exception exp)
            {
                // Failures are only logged; the caller still fills the row and evaluates whatever
                // resolvedFolderCondition holds at this point.
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1712(), exp.Message);
            }
        }

        /// <summary>
        /// This method is used to construct list of system columns
        /// </summary>
        void FillRowFields(DateTime created, DateTime modified,
                         double version, string logicalPath, string spLocation,
                         string spFolderPath, string spFolderName, string spFolderUrl,
                         string oldSpUrl, string oldSpLocation,
                         string versionLabel, string currentFlag, bool isFolder, string
                         setName, double parentId, string parentSiteName,
             string parentSiteUrl, string docSetName, string siteUrl, string changeType)
        {
            // These locals receive the local-time calendar dates that go into the short-date
            // columns.
            DateTime createdLocal = DateTime.MinValue;
            DateTime modifiedLocal = DateTime.MinValue;

            // Nothing is written when metadataEnabled is false or metadataTable is null, and the
            // row is left as it was.
            if (metadataEnabled)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        // Creates the row once per object; the FillMetadataColumns variants reuse
                        // the same row, so system columns and user columns end up together. NewRow
                        // returns a detached row, which joins metadataTable only inside
                        // EvaluateRuleCondition.
                        if (metadataRow == null)
                        {
                            metadataRow = metadataTable.NewRow();
                        }

                        // Each date is shifted to local time and cut to midnight for the
                        // short-date columns, while the neighbouring columns keep the unchanged
                        // value. For instance, a UTC value of 23:30 in a zone two hours ahead is
                        // 01:30 locally, so the short-date column shows the following day.
                        createdLocal = created.ToLocalTime().Date;
                        modifiedLocal = modified.ToLocalTime().Date;

                        metadataRow[StringTable.ReadCreatedDateColumn()] = createdLocal.ToShortDateString();
                        metadataRow[StringTable.ReadText1592()] = created;
                        metadataRow[StringTable.ReadStringAt8Len16()] = modifiedLocal.ToShortDateString();
                        metadataRow[StringTable.ReadText1602()] = modified;
                        // version arrives as a double; folder checks pass 0.0 and list checks pass
                        // 1.0.
                        metadataRow[StringTable.ReadVersionColumn()] = version;
                        // Both logical-path columns are blanked first and then exactly one is
                        // filled according to isFolder. This ensures that a path left in the
                        // reused row by an object of the other kind cannot survive.
                        metadataRow[StringTable.ReadStringAt10534Len18()] = string.Empty;
                        metadataRow[StringTable.ReadStringAt10014Len22()] = string.Empty;
                        metadataRow[StringTable.ReadStringAt1272Len38()] = setName;
                        metadataRow[StringTable.ReadText1612()] = parentId;

                        // Folders put logicalPath in the ReadStringAt10014Len22 column; files and
                        // items put it in the ReadStringAt10534Len18 column.
                        if (isFolder)
                        {
                            metadataRow[StringTable.ReadStringAt10014Len22()] = logicalPath;
                        }
                        else
                        {
                            metadataRow[StringTable.ReadStringAt10534Len18()] = logicalPath;
                        }

                        // The location and URL columns are copied straight from the arguments:
                        // current location, old location, old URL, then folder path, name and URL.
                        // List checks pass the list URL for both old values.
                        metadataRow[StringTable.ReadStringAt2764Len34()] = spLocation;
                        metadataRow[StringTable.ReadStringAt7816Len20()] = oldSpLocation;
                        metadataRow[StringTable.ReadStringAt7354Len22()] = oldSpUrl;
                        metadataRow[StringTable.ReadStringAt8458Len28()] = spFolderPath;
                        metadataRow[StringTable.ReadStringAt5048Len54()] = spFolderName;
                        metadataRow[StringTable.ReadStringAt45206Len30()] = spFolderUrl;
                        metadataRow[StringTable.ReadVersionLabelColumn()] = versionLabel;
                        metadataRow[StringTable.ReadCurrentFlagColumn()] = currentFlag;
                        metadataRow[StringTable.ReadParentSiteNameColumn()] = parentSiteName;
                        metadataRow[StringTable.ReadParentSiteUrlColumn()] = parentSiteUrl;
                        metadataRow[StringTable.ReadText1622()] = docSetName;
                        metadataRow[StringTable.ReadStringAt1210Len44()] = siteUrl;
                        // Item and file checks pass the record's change type as text; folder and
                        // list checks pass ReadDefaultChangeType.
                        metadataRow[StringTable.ReadStringAt23068Len32()] = changeType;
                    }
                }
                catch (Exception exp)
                {
                    // A failing column assignment, such as a column name missing from
                    // metadataTable, stops the remaining assignments and is only logged.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1632(), exp.Message);
                }
            }
        }

        /// <summary>
        ///  This method is used to construct the columns, if the object is list item. 
        /// </summary>
        void FillMetadataColumns(RemoteSiteModel.DocumentRecord item)
        {

            // parsedDate, fieldName and value are reused across loop iterations; value is
            // reassigned from the record before each matched column is handled.
            DateTime parsedDate = DateTime.MinValue;
            string fieldName = string.Empty;
            string value = string.Empty;

            // Copies each user-selected field of the record into the shared row, converted by
            // column type before a filter is run on it.
            if (metadataEnabled)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (metadataRow == null)
                        {
                            metadataRow = metadataTable.NewRow();
                        }
                        // Every configured field is compared with every column from
                        // GetColumnDetails. A column is written once for each configured field
                        // whose display name matches it, ignoring case. The column whose internal
                        // name equals ReadStringAt5800Len22 is never written here.
                        foreach (Pelvera.SPListX.Exporting.Model.FieldNameCollection field in ExportSettings.FieldNameCollection)
                        {
                            foreach (RemoteSiteModel.ColumnDefinition column in ExportEnvironment.GetColumnDetails())
                            {
                                if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase)
                                     && column.GetInternalName() != StringTable.ReadStringAt5800Len22())
                                {
                                    // The internal name is used both to read the record's value
                                    // and as the metadataTable column name. If the table lacks
                                    // that column, the assignment throws and the outer catch ends
                                    // the loop.
                                    fieldName = column.GetInternalName();                                   
                                    // Convert.ToString turns a null value into an empty string,
                                    // and every branch below writes an empty value as DBNull.
                                    value = Convert.ToString(item.GetFieldValues()[fieldName]);

                                    // Dates are parsed with invariant culture and treated as UTC,
                                    // then shifted by the negative of GetTimeZoneBias minutes and
                                    // written as a short-date string. For example, 23:30 with a
                                    // bias of -60 gives 00:30, so the next day's date is stored;
                                    // with a bias of 60 it gives 22:30 on the same day. Text that
                                    // does not parse becomes DBNull.
                                    if (column.GetFieldType() == StringTable.ReadDateTimeType())
                                    {
                                        //Date
                                        if (!string.IsNullOrEmpty(value) && DateTime.TryParse(value,
                                                 System.Globalization.CultureInfo.InvariantCulture,
                                               System.Globalization.DateTimeStyles.AdjustToUniversal
                                             | System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            metadataRow[fieldName] = parsedDate.AddMinutes((-ExportEnvironment.GetTimeZoneBias())).ToShortDateString();
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadNumberType())
                                    {
                                        //Number
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // double.Parse reads the text with the current culture
                                            // and throws on text it cannot read. The outer catch
                                            // then logs and skips every column not yet written.
                                            metadataRow[fieldName] = 
                                            Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }


                                    }
                                    else if (column.GetFieldType() == StringTable.ReadText0382())
                                    {
                                        //Currency
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // Currency is converted exactly like Number.
                                            metadataRow[fieldName] = 
                                            Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadBooleanType())
                                    {
                                        //Boolean
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // Only a value equal to ReadTrueValue, compared
                                            // case-sensitively, gives ReadYesText; any other
                                            // non-empty value gives ReadNoText.
                                            if (value == StringTable.ReadTrueValue())
                                            {
                                                metadataRow[fieldName] = StringTable.ReadYesText();
                                            }
                                            else
                                            {
                                                metadataRow[fieldName] = StringTable.ReadNoText();
                                            }
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadLookupType())
                                    {
                                        //Lookup
                                        System.Xml.XmlElement element = item.GetXmlElement();
                                        // Lookups read a raw attribute from the record's XML
                                        // element, named by the ReadText1572 prefix plus the
                                        // internal name after HTML decoding.
                                        string attributeName = System.Web.HttpUtility.HtmlDecode(StringTable.ReadText1572() + column.GetInternalName());
                                        if (element.HasAttribute(attributeName))
                                        {
                                            value = element.Attributes[attributeName].Value;
                                            // Keeps the text after the first ReadTokenDelimiter;
                                            // if the delimiter is absent, IndexOf gives -1 and
                                            // Substring(0) keeps the whole value. When the
                                            // attribute itself is absent, the value read from
                                            // GetFieldValues is used unchanged.
                                            value = value.Substring(value.IndexOf(StringTable.ReadTokenDelimiter()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = value;
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadStringAt5944Len12()
                                            || column.GetFieldType() == StringTable.ReadText298()
                                            || column.GetFieldType() == StringTable.ReadText129()
                                            || column.GetFieldType() == StringTable.ReadStringAt5960Len12()
                                            || column.GetFieldType() == StringTable.ReadText128()
                                            )
                                    {
                                        //Text
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // The five listed text-like types go through
                                            // JoinTrimmedValues before being stored.
                                            metadataRow[fieldName] = App.ExportFilters.CamlRuleBuilder.JoinTrimmedValues(value);
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }
                                    }
                                    else
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // Any other field type is stored as its plain string.
                                            metadataRow[fieldName] = value;

                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }
                                    }
                                }
                            }
                        }

                    }
                }
                catch (Exception exp)
                {
                    // Logged only; the row keeps whichever columns were written before the
                    // failure.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1582(), exp.Message);
                }
            }
        }

        /// <summary>
        ///  This method is used to construct the columns, if the object is
        /// list item. 
        /// </summary>
        void FillMetadataColumns(RemoteSiteModel.ExportItemInfo item)
        {

            // Applies the same type-by-type mapping as the DocumentRecord overload, reading from
            // an ExportItemInfo; ShouldExportFolder calls this overload after ReplaceDateTokens
            // and FillRowFields.
            DateTime parsedDate = DateTime.MinValue;
            string fieldName = string.Empty;
            string value = string.Empty;

            if (metadataEnabled)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (metadataRow == null)
                        {
                            metadataRow = metadataTable.NewRow();
                        }
                        foreach (Pelvera.SPListX.Exporting.Model.FieldNameCollection field in
                                        ExportSettings.FieldNameCollection)
                        {
                            foreach (RemoteSiteModel.ColumnDefinition column in
                                     ExportEnvironment.GetColumnDetails())
                            {
                                if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase)
                                     && column.GetInternalName() != StringTable.ReadStringAt5800Len22())
                                {
                                    fieldName = column.GetInternalName();
                                    // The internal name both indexes the item's field values and
                                    // names the target column in metadataTable.
                                    value = Convert.ToString(item.GetFieldValues()[fieldName]);

                                    // Dates use the same UTC parse and GetTimeZoneBias shift, so
                                    // near midnight the stored short date can differ by a day from
                                    // the raw value.
                                    if (column.GetFieldType() == StringTable.ReadDateTimeType())
                                    {
                                        //Date
                                        if (!string.IsNullOrEmpty(value) && DateTime.TryParse(value,
                                                     System.Globalization.CultureInfo.InvariantCulture,
                                                   System.Globalization.DateTimeStyles.AdjustToUniversal
                                                 | System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            metadataRow[fieldName] = parsedDate.AddMinutes((-ExportEnvironment.GetTimeZoneBias())).ToShortDateString();
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadNumberType())
                                    {
                                        //Number
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // Text that double.Parse cannot read throws here, and
                                            // the remaining columns are skipped by the outer
                                            // catch.
                                            metadataRow[fieldName] = 
                                            Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }
                                    }
                                    else if (column.GetFieldType() == StringTable.ReadText0382())
                                    {
                                        //Currency
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = 
                                            Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadBooleanType())
                                    {
                                        //Boolean
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // Case-sensitive comparison; only the exact
                                            // ReadTrueValue text maps to ReadYesText.
                                            if (value == StringTable.ReadTrueValue())
                                            {
                                                metadataRow[fieldName] = StringTable.ReadYesText();
                                            }
                                            else
                                            {
                                                metadataRow[fieldName] = StringTable.ReadNoText();
                                            }
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadLookupType())
                                    {
                                        //Lookup
                                        System.Xml.XmlElement element = item.GetXmlElement();
                                        string attributeName = System.Web.HttpUtility.HtmlDecode(StringTable.ReadText1572() + column.GetInternalName());
                                        // If the element has no such attribute, value still holds
                                        // the text taken from GetFieldValues.
                                        if (element.HasAttribute(attributeName))
                                        {
                                            value = element.Attributes[attributeName].Value;
                                            // Substring after IndexOf + 1 keeps everything after
                                            // the first delimiter, or the whole string when there
                                            // is none.
                                            value = value.Substring(value.IndexOf(StringTable.ReadTokenDelimiter()) + 1);
                                        }

                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = value;
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadStringAt5944Len12()
                                            || column.GetFieldType() == StringTable.ReadText298()
                                             || column.GetFieldType() == StringTable.ReadText129()
                                             || column.GetFieldType() == StringTable.ReadStringAt5960Len12()
                                            || column.GetFieldType() == StringTable.ReadText128()
                                            )
                                    {
                                        //Text
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = App.ExportFilters.CamlRuleBuilder.JoinTrimmedValues(value);
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }
                                    }
                                    else
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = value;

                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }
                                    }
                                }
                            }
                        }

                    }
                }
                catch (Exception exp)
                {
                    // Logged only; columns written before the failure stay in the row and are
                    // still evaluated.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1582(), exp.Message);
                }
            }
        }

        /// <summary>
        ///  This method is used to construct the columns, if the object is list item. 
        /// </summary>
        private void FillFileMetadataColumns(RemoteSiteModel.ExportItem item)
        {
            // Applies the same mapping again for ExportItem records; ShouldExportFile calls it
            // after ResolveDateTokensAlt and FillRowFields.
            DateTime parsedDate = DateTime.MinValue;
            string fieldName = string.Empty;
            string value = string.Empty;

            if (metadataEnabled)
            {
                try
                {
                    if (metadataTable != null)
                    {
                        if (metadataRow == null)
                        {
                            metadataRow = metadataTable.NewRow();
                        }
                        foreach (Pelvera.SPListX.Exporting.Model.FieldNameCollection field in
                                    ExportSettings.FieldNameCollection)
                        {
                            foreach (RemoteSiteModel.ColumnDefinition column in
                                    ExportEnvironment.GetColumnDetails())
                            {
                                if (string.Equals(field.DisplayName, column.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase)
                                    && column.GetInternalName() != StringTable.ReadStringAt5800Len22())
                                {
                                    fieldName = column.GetInternalName();
                                    value = Convert.ToString(item.GetFieldValues()[fieldName]);
                                    // Dates are parsed as UTC with invariant culture and shifted
                                    // by minus GetTimeZoneBias minutes before the short date is
                                    // taken.
                                    if (column.GetFieldType() == StringTable.ReadDateTimeType())
                                    {
                                        //Date
                                        if (!string.IsNullOrEmpty(value) && DateTime.TryParse(value,
                                                   System.Globalization.CultureInfo.InvariantCulture,
                                                 System.Globalization.DateTimeStyles.AdjustToUniversal
                                               | System.Globalization.DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            metadataRow[fieldName] = parsedDate.AddMinutes((-ExportEnvironment.GetTimeZoneBias())).ToShortDateString();
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadNumberType())
                                    {
                                        //Number
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            // Numbers and currency both become doubles; unreadable
                                            // text throws to the outer catch.
                                            metadataRow[fieldName] = 
                                            Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadText0382())
                                    {
                                        //Currency
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = 
                                            Convert.ToDouble(double.Parse(value));
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadBooleanType())
                                    {
                                        //Boolean
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            if (value == StringTable.ReadTrueValue())
                                            {
                                                metadataRow[fieldName] = StringTable.ReadYesText();
                                            }
                                            else
                                            {
                                                metadataRow[fieldName] = StringTable.ReadNoText();
                                            }
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadLookupType())
                                    {
                                        //Lookup
                                        System.Xml.XmlElement element = item.GetXmlElement();
                                        string attributeName = System.Web.HttpUtility.HtmlDecode(StringTable.ReadText1572() + column.GetInternalName());
                                        if (element.HasAttribute(attributeName))
                                        {
                                            value = element.Attributes[attributeName].Value;
                                            // Keeps the part after the first ReadTokenDelimiter,
                                            // or the whole attribute value when the delimiter is
                                            // missing.
                                            value = value.Substring(value.IndexOf(StringTable.ReadTokenDelimiter()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = value;
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                    else if (column.GetFieldType() == StringTable.ReadStringAt5944Len12()
                                              || column.GetFieldType() == StringTable.ReadText298()
                                               || column.GetFieldType() == StringTable.ReadText129()
                                               || column.GetFieldType() == StringTable.ReadStringAt5960Len12()
                                              || column.GetFieldType() == StringTable.ReadText128()
                                            )
                                    {
                                        //Text
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = App.ExportFilters.CamlRuleBuilder.JoinTrimmedValues(value);
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }
                                    }
                                    else
                                    {
                                        if (!string.IsNullOrEmpty(value))
                                        {
                                            metadataRow[fieldName] = value;
                                        }
                                        else
                                        {
                                            metadataRow[fieldName] = DBNull.Value;
                                        }

                                    }
                                }
                            }
                        }

                    }
                }
                catch (Exception exp)
                {
                    // Logged only; the caller still evaluates the rule against the partly filled
                    // row.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1582(), exp.Message);
                }
            }
        }

        /// <summary>
        /// This method is used check metadata Condition
        /// </summary>
        MetadataRuleValidationResult EvaluateRuleCondition(out string statusMessage, string condition, string resolvedCondition)
        {
            // ErrorOccurred is returned both when metadataTable is null, with an empty
            // statusMessage, and when evaluation throws.
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            statusMessage = "";
            if (metadataTable != null)
            {
                try
                {
                    // The table is emptied and only the current row is added, so the filter tests
                    // this one object alone. If metadataRow is null the table stays empty and any
                    // non-empty condition is NotSatisfied.
                    metadataTable.Rows.Clear();
                    if (metadataRow != null)
                    {
                        metadataTable.Rows.Add(metadataRow);
                        metadataRow.AcceptChanges();
                    }

                    // An empty condition counts as satisfied without running any filter.
                    if (condition != string.Empty)
                    {
                        DataRow[] rows = null;
                        // hasDateTokens holds whatever the most recent date-token resolution set;
                        // when it is true, the resolved text with real dates is filtered instead
                        // of the raw condition.
                        if (hasDateTokens)
                        {
                            rows = metadataTable.Select(resolvedCondition);
                        }
                        else
                        {
                            rows = metadataTable.Select(condition);
                        }

                        // Since the table holds at most one row, Length can only be 0 or 1 here: 1
                        // means the row matched the filter.
                        if (rows != null && rows.Length == 1)
                        {
                            result = MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            result = MetadataRuleValidationResult.NotSatisfied;

                        }
                    }
                    else
                    {
                        result = MetadataRuleValidationResult.Satisfied;
                    }
                }
                catch (Exception exp)
                {

                    // Filter syntax errors or type mismatches raised by Select end up here.
                    // statusMessage becomes ReadText1552 followed by the exception message, and
                    // the log entry carries listCondition whichever condition was evaluated.
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    statusMessage = StringTable.ReadText1552() + exp.Message;
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText1562(), exp.Message, listCondition);
                }
            }
            return result;
        }

        /// <summary>
        /// Decides whether a list item record is exported. It returns true when item rules are off,
        /// no item rules exist or skipItemRules is set; otherwise it returns true only when the
        /// rule result agrees with ExportIfRuleSatisfied. A non-empty ruleError, an ErrorOccurred
        /// result or an exception gives false.
        /// </summary>
        public bool ShouldExportItem(RemoteSiteModel.DocumentRecord item, string exportPath, string sourceUrl, double version)
        {
            bool shouldExport = false;

            // LoadFileInfo is called before the shared fields and isDocumentSetItem are read
            // below.
            LoadFileInfo(item);

            // Document-set items turn skipItemRules off, and the field stays false for later calls
            // because nothing here sets it back.
            if (isDocumentSetItem && skipItemRules)
                skipItemRules = false;

            // hasEmptyValue blocks the inverse rule: with ExportIfRuleSatisfied false, an item
            // whose condition field is empty is not exported even though the rule did not match.
            bool hasEmptyValue = false;

            try
            {
                if (ExportSettings.ItemRuleSettings.ApplyExportCondition && ExportSettings.ItemMetadataRules.Count > 0
                     && !(skipItemRules))
                {
                    // A non-empty ruleError leaves shouldExport false, so every item is skipped
                    // while that error is set.
                    if (string.IsNullOrEmpty(ruleError))
                    {
                        // Date tokens are resolved before the row is filled, and isFolder is
                        // passed as false so the logical path lands in the file path column.
                        ResolveDateTokens(item);
                        FillRowFields(fileCreated,
                           fileModified, fileVersion,
                           fileLogicalPath, fileLocation, spFolderPath,
                           spFolderName, spFolderUrl, oldFileUrl,
                           oldFileLocation,
                           versionLabel,
                           currentFlag, false, setName, parentId, parentSiteName, parentSiteUrl, docSetName,
                        siteUrl, item.GetChangeType().ToString());
                        string message = string.Empty;

                        // User-selected columns are added to the same row after the system
                        // columns.
                        FillMetadataColumns(item);


                        if (metadataRow != null && !string.IsNullOrEmpty(itemCondition))
                        {
                            // ExtractFieldName takes the field named in itemCondition, and that
                            // row value is tested for emptiness. If the name is not a column of
                            // metadataTable, the indexer throws and the outer catch returns false.
                            hasEmptyValue = string.IsNullOrEmpty(Convert.ToString(metadataRow[App.ExportFilters.CamlRuleBuilder.ExtractFieldName(itemCondition)]));
                        }

                        MetadataRuleValidationResult result = EvaluateRuleCondition(out message, itemCondition, resolvedItemCondition);

                        // Example: with ExportIfRuleSatisfied false and a condition on a field
                        // empty for this item, Select finds no match and returns NotSatisfied, but
                        // hasEmptyValue keeps shouldExport false. With that field holding a
                        // non-matching value, the item is exported.
                        if (result == MetadataRuleValidationResult.Satisfied
                            && ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            shouldExport = true;
                        }
                        else if (result == MetadataRuleValidationResult.NotSatisfied
                            && ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied == false && !hasEmptyValue)
                        {
                            shouldExport = true;
                        }
                    }
                }
                else
                {
                    shouldExport = true;
                }
            }
            catch (Exception exp)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1542(), exp.Message);
            }
            finally
            {
                // Dropping metadataRow makes the next object's fill calls start from a new row.
                metadataRow = null;
            }

            return shouldExport;
        }

        /// <summary>
        /// Decides whether a file is exported, like ShouldExportItem, but forceExport overrides
        /// every rule and there is no empty-field check. As a result, with ExportIfRuleSatisfied
        /// false, a file with an empty condition field is exported when the filter does not match.
        /// </summary>
        public bool ShouldExportFile(RemoteSiteModel.ExportItem item, string exportPath, string sourceUrl, double version, bool forceExport)
        {
            bool shouldExport = false;

            // LoadDocumentInfo is called before the shared fields and isDocumentSetItem are read
            // below.
            LoadDocumentInfo(item);

            if (isDocumentSetItem && skipItemRules)
                skipItemRules = false;

            try
            {
                // forceExport returns true before any row is filled or any rule evaluated.
                if (forceExport)
                {
                    shouldExport = true;
                }
                else if (ExportSettings.ItemRuleSettings.ApplyExportCondition && ExportSettings.ItemMetadataRules.Count > 0
                       && !(skipItemRules))
                {
                    if (string.IsNullOrEmpty(ruleError))
                    {
                        // ResolveDateTokensAlt and FillFileMetadataColumns are the ExportItem
                        // counterparts of the calls used for list items.
                        ResolveDateTokensAlt(item);
                        string message = string.Empty;
                        FillRowFields(fileCreated,
                           fileModified, fileVersion,
                           fileLogicalPath, fileLocation, spFolderPath,
                           spFolderName, spFolderUrl, oldFileUrl,
                           oldFileLocation,
                           versionLabel,
                           currentFlag, false, setName, parentId, parentSiteName, parentSiteUrl, docSetName,
                           siteUrl, item.GetChangeType().ToString());
                        FillFileMetadataColumns(item);

                        MetadataRuleValidationResult result = EvaluateRuleCondition(out message, itemCondition, resolvedItemCondition);

                        // Satisfied exports only under ExportIfRuleSatisfied; NotSatisfied exports
                        // only when it is false; ErrorOccurred never exports.
                        if (result == MetadataRuleValidationResult.Satisfied
                            && ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            shouldExport = true;
                        }
                        else if (result == MetadataRuleValidationResult.NotSatisfied
                            && ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied == false)
                        {
                            shouldExport = true;
                        }
                    }
                }
                else
                {
                    shouldExport = true;
                }
            }
            catch (Exception exp)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1532(), exp.Message);
            }
            finally
            {
                // metadataRow is dropped only when currentItem is set; otherwise the row stays,
                // and the next fill call writes into it instead of creating a new one.
                if (currentItem != null)
                {
                    metadataRow = null;
                }
            }
            return shouldExport;
        }

        /// <summary>
        /// Condtion verification while exporting list
        /// </summary>
        public bool ShouldExportList(RemoteSiteModel.ExportContext context)
        {
            // Returns true when list rules are off or none exist; otherwise only when the rule
            // result agrees with ListRuleSettings.ExportIfRuleSatisfied.
            bool shouldExport = false;

            // LoadItemInfo is called before the shared fields passed to FillRowFields are read.
            LoadItemInfo(context);

            try
            {
                // List checks use MetadataRules and ListRuleSettings rather than the item
                // settings, and this path has no ruleError check.
                if (ExportSettings.ListRuleSettings.ApplyExportCondition && ExportSettings.MetadataRules.Count > 0)
                {
                    ClearResults();
                    // Lists only get system columns: both dates are DateTime.Now, version is 1.0,
                    // and the list URL fills both old URL and old location. No user columns are
                    // filled in this call.
                    FillRowFields(DateTime.Now, DateTime.Now, 1.0, context.GetLogicalPath(),
                        context.GetList().GetLocation(), spFolderPath, spFolderName, spFolderUrl,
                        context.GetList().GetUrl(),
                        context.GetList().GetUrl(),
                        versionLabel,
                        currentFlag, false, setName, parentId, parentSiteName, parentSiteUrl, docSetName, siteUrl, StringTable.ReadDefaultChangeType());
                    string message = string.Empty;

                    // No resolved condition is passed, so listCondition is filtered as written
                    // while hasDateTokens is false.
                    MetadataRuleValidationResult result = EvaluateRuleCondition(out message, listCondition, null);

                    if (result == MetadataRuleValidationResult.Satisfied
                        && ExportSettings.ListRuleSettings.ExportIfRuleSatisfied)
                    {
                        shouldExport = true;
                    }
                    else if (result == MetadataRuleValidationResult.NotSatisfied
                        && ExportSettings.ListRuleSettings.ExportIfRuleSatisfied == false)
                    {
                        shouldExport = true;
                    }
                }
                else
                {
                    shouldExport = true;
                }
            }
            catch (Exception exp)
            {
                // An exception leaves shouldExport false and is only logged.
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1522(), exp.Message);
            }
            finally
            {
                if (context != null)
                {
                    context = null;
                }
            }
            return shouldExport;
        }

        /// <summary>
        /// condtion varification for folder export 
        /// </summary>
        public bool ShouldExportFolder(RemoteSiteModel.ExportItemInfo item, string exportPath, double version, Guid listId)
        {
            // The result follows the folder rule alone; the packaging step further down does not
            // change it.
            bool shouldExport = false;

            // LoadFolderInfo is called before isDocumentSetItem and the folder fields are read
            // below.
            LoadFolderInfo(item);

            // Document set folders always have folder rules applied, even when skipping was asked for.
            if (isDocumentSetItem && skipFolderRules)
            {
                skipFolderRules = false;
            }

            try
            {
                if (ExportSettings.FolderRuleSettings.ApplyExportCondition && ExportSettings.FolderMetadataRules.Count > 0
                    && !(skipFolderRules))
                {
                    // A non-empty ruleError leaves shouldExport false, but the packaging step
                    // below still runs.
                    if (string.IsNullOrEmpty(ruleError))
                    {
                        // ReplaceDateTokens must come before FillRowFields, because it deletes
                        // metadataRow and clears metadataTable; reversing the order would discard
                        // the folder's row values.
                        ReplaceDateTokens(item);
                        string message = string.Empty;

                        // Folders pass 0.0 as version and true for isFolder, and folderUrl takes
                        // the spFolderUrl slot.
                        FillRowFields(folderCreated,
                            folderModified, 0.0,
                            folderLogicalPath, folderLocation,
                            spFolderPath,
                             spFolderName, folderUrl,
                             oldFolderUrl,
                             oldFolderLocation,
                             versionLabel,
                            currentFlag, true, setName, parentId, parentSiteName, parentSiteUrl, docSetName, siteUrl, StringTable.ReadDefaultChangeType());
                        // Uses the ExportItemInfo overload to add the user-selected columns to the
                        // folder's row.
                        FillMetadataColumns(item);


                        MetadataRuleValidationResult result = EvaluateRuleCondition(out message, folderCondition, resolvedFolderCondition);

                        if (result == MetadataRuleValidationResult.Satisfied
                            && ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            shouldExport = true;
                        }
                        else if (result == MetadataRuleValidationResult.NotSatisfied
                            && ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied == false)
                        {
                            shouldExport = true;
                        }
                    }
                }
                else
                {
                    shouldExport = true;
                }

                // The packaging and metadata-file step below runs whatever the rule decided.
                // documentSetPath keeps its earlier value when the item has no document set.
                if (item.GetDocumentSet() != null)
                {
                    documentSetPath = item.GetDocumentSet().FullPath;
                }

                // Path.Combine joins the export root and the folder's logical path, so Out and A\B
                // give Out\A\B; a rooted logical path replaces the root entirely.
                string folderPath = System.IO.Path.Combine(exportPath, folderLogicalPath);

                // This step continues only when documentSetPath starts with ReadText318, ignoring
                // case, and at least one further condition holds. Those are: top-level folders for
                // empty items are requested, physical files are not exported, or
                // GetDocLibFolderCount is not 1.
                if (documentSetPath.StartsWith(StringTable.ReadText318(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || !ExportSettings.FileOptions.ExportPhysicalFile
                    || ExportEnvironment.GetDocLibFolderCount() != 1)
                    {
                        // The directory is created only when packaging and document-set packaging
                        // are both on, physical files are exported and the directory does not yet
                        // exist. topLevelFolderCreated records that it was made here.
                        if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableDocumentSetPackaging
                            && !FileSystemHelpers.DirectoryHelper.Exists(folderPath)
                            && ExportSettings.FileOptions.ExportPhysicalFile)
                        {
                            FileSystemHelpers.DirectoryHelper.Create(folderPath);
                            topLevelFolderCreated = true;
                        }

                        if (ExportSettings.Metadata.CreateMetadataFile)
                        {
                            // WriteMetadataFile runs whenever CreateMetadataFile is set, whether
                            // or not the directory was created by this call.
                            WriteMetadataFile(item, listId, folderPath);
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // An exception in the packaging step is logged, but shouldExport keeps the value
                // already decided by the rule.
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText1322(), StringTable.ReadText1512(), exp.Message);
            }
            finally
            {
                // As in ShouldExportFile, metadataRow is dropped only when currentItem is set.
                if (currentItem != null)
                {
                    metadataRow = null;
                }
            }
            return shouldExport;
        }
    }
}
