/*
 * Turns the mapped columns of a source row into field value text for a remote list item, and
 * stages the item's created and modified dates. BuildFieldValues and BuildUserFieldValues walk the
 * same column list from _listCache and skip the same reserved fields. For each remaining field
 * they pass its source text to mm and then to CheckRequiredValue, which collects output in a
 * shared StringBuilder; the user variant first rewrites user names through user and domain mapping
 * templates. UpdateSystemDates picks each date from the task's metadata settings, may fall back to
 * an alternate date for one task type, records messages and error flags in instance fields, and
 * stages the value on the item. The builders set _destinationList's DateTimeKind to Local while
 * they run, and the date writes switch it to Unspecified or Utc around each write.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Data;
using System.Text;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace ListUpdaterEngine
{
    /// <summary>
    /// Task runner whose methods here share instance state: the error texts, flags and date fields
    /// that UpdateSystemDates writes, the fields he and _FunctionerrorMessage, and the DateTimeKind
    /// on _destinationList, which each method here may change.
    /// </summary>
    public class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Builds the combined field value text for item from the mapped columns, choosing bbk or
        /// bbj by useSecondaryColumns. It returns an empty string when nothing was produced or when
        /// the whole pass failed, and hasErrors reports field errors collected by CheckRequiredValue.
        /// </summary>
        private string BuildFieldValues(RemoteSiteModel.ExportItem item, DataRow row, out bool hasErrors, bool useSecondaryColumns)
        {
            // CheckRequiredValue receives this builder for every field that passes the filters, so
            // text builds up across columns; its final length decides between the empty and the
            // non-empty return.
            StringBuilder values = new StringBuilder();

            hasErrors = false;
            RemoteSiteModel.RemoteListField field = null;
            // Makes each field count once. When two columns resolve to the same field, only the
            // first column that passes every filter is used. A column dropped by a later filter,
            // such as gp, does not mark the field, so another column can still supply it.
            List<RemoteSiteModel.RemoteListField> processedFields = new List<RemoteSiteModel.RemoteListField>();

            try
            {
                // Field values in this pass are built with _destinationList set to Local. The finally block
                // switches it back.
                _destinationList.SetDateTimeKind(System.DateTimeKind.Local);

                // Clears the shared UUlxKZ flag before any column is handled, so a value left from
                // an earlier call does not carry into this pass.
                UUlxKZ = false;
                List<DataColumn> columns = null;
                // useSecondaryColumns picks bbk over bbj; BuildUserFieldValues makes the same
                // choice.
                if (useSecondaryColumns)
                {
                    columns = _listCache.bbk;
                }
                else
                {
                    columns = _listCache.bbj;
                }
                foreach (DataColumn column in columns)
                {
                    // Each column has its own try. An exception for one column, whether from the
                    // FieldsByColumn lookup, mm or CheckRequiredValue, is logged and the loop
                    // moves on; values keeps what earlier columns added.
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        // A column that resolves to a null field is skipped without logging.
                        if (field == null)
                        {
                            continue;
                        }
                        // A field is skipped when its display name matches aae or its internal
                        // name matches any of the ten values listed, compared case-insensitively
                        // under invariant culture. acb and Р are the internal names
                        // UpdateSystemDates writes the created and modified dates to, so those
                        // fields are never filled from mapped columns here.
                        if (string.Compare(b.y.aae(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 || (((((((((string.Compare(b.y.и(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 
                            || string.Compare(b.y.acb(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.Р(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.У(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.Ц(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.Г(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.к(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.adv(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.adw(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.в(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0))
                        {
                            continue;
                        }
                        if (processedFields.Contains(field))
                        {
                            continue;
                        }
                        // Any field for which mn returns true is left out; this check runs before
                        // the field is added to processedFields.
                        if (mn(item, field))
                        {
                            continue;
                        }
                        // When _taskType equals aec, only columns named in gp are processed.
                        if (_taskType == b.y.aec() && !gp.Contains(column.ColumnName))
                        {
                            continue;
                        }
                        processedFields.Add(field);
                        string sourceValue = string.Empty;
                        string source = string.Empty;
                        // The loop does not break, so when several mappings have this column as
                        // Destination, the last one wins. With no match, sourceValue stays empty.
                        // sourceValue here is the trimmed Source text of the mapping itself, not a
                        // value read from row.
                        foreach (MappingColumns mapping in hd.ColumnMapping.Columns)
                        {
                            if (string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                source = mapping.Source.Trim();
                                sourceValue = source;
                            }
                        }
                        string fieldError = string.Empty;
                        string fieldValue = string.Empty;
                        // mm produces the value text and an error text from the field and source
                        // text. Both go, with the source text, to CheckRequiredValue together with
                        // values and hasErrors by ref. That call is the only place this loop adds
                        // to values or sets hasErrors.
                        fieldValue = mm(item, field, sourceValue, out fieldError);
                        CheckRequiredValue(field, sourceValue, fieldError, fieldValue, values, ref hasErrors);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                            b.y.zf(), b.y.ahq(), ex.Message
                                           );
                    }
                }
                if (values.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return values.ToString();
                }
            }
            catch (Exception ex)
            {
                // An exception outside the per-column try, such as a null column list, is logged
                // and falls through to the empty return below. hasErrors keeps whatever
                // CheckRequiredValue set before the failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                           b.y.zf(), b.y.ahq(), ex.Message
                                        );
            }
            finally
            {
                // This runs on normal return and after a logged exception alike. It restores the
                // Utc kind set at the top, so later calls through _destinationList do not inherit Local.
                _destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
            }
            return string.Empty;
            
        }
        /// <summary>
        /// Uses the same column walk and reserved-field filters as BuildFieldValues, but keeps only
        /// columns named in HCi25, whatever the task type. The source text comes from li reading
        /// row. For fields whose type name is aee or aef, the names are rewritten through the user
        /// and domain templates and mm is run a second time. Returns the text CheckRequiredValue
        /// collected, or string.Empty when there is none or when the pass fails outside the
        /// per-column try.
        /// </summary>
        private string BuildUserFieldValues(RemoteSiteModel.ExportItem item, DataRow row, out bool hasErrors, bool useSecondaryColumns)
        {
            StringBuilder values = new StringBuilder();
            hasErrors = false;
            RemoteSiteModel.RemoteListField field = null;
            List<RemoteSiteModel.RemoteListField> processedFields = new List<RemoteSiteModel.RemoteListField>();
            try
            {
                _destinationList.SetDateTimeKind(System.DateTimeKind.Local);

                UUlxKZ = false;
                List<DataColumn> columns = new List<DataColumn>();
                    if (useSecondaryColumns)
                    {
                        columns = _listCache.bbk;
                    }
                    else
                    {
                        columns = _listCache.bbj;
                    }
                foreach (DataColumn column in columns)
                {
                    // As in BuildFieldValues, a failure for one column is logged and the loop
                    // continues with the next.
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        if (field == null)
                        {
                            continue;
                        }
                        // Same reserved-field filter as in BuildFieldValues; acb and Р are
                        // excluded here too.
                        if (string.Compare(b.y.aae(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 || (((((((((string.Compare(b.y.и(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 
                            || string.Compare(b.y.acb(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.Р(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.У(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.Ц(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.Г(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.к(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.adv(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.adw(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) 
                            || string.Compare(b.y.в(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0))
                        {
                            continue;
                        }
                        if (processedFields.Contains(field))
                        {
                            continue;
                        }
                        if (mn(item, field))
                        {
                            continue;
                        }
                        // Unlike the gp filter in BuildFieldValues, which applies only when
                        // _taskType equals aec, HCi25 filters on every call. A column not named in
                        // it is skipped before its field is marked processed.
                        if (!HCi25.Contains(column.ColumnName))
                        {
                            continue;
                        }
                        processedFields.Add(field);
                        string sourceValue = string.Empty;
                        // The first mapping whose Destination matches this column ends the loop.
                        // li reads the column's value from row and reports a problem through the
                        // shared _FunctionerrorMessage field, which each call overwrites because
                        // it is an out argument.
                        foreach (MappingColumns mapping in hd.ColumnMapping.Columns)
                        {
                            if (string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                row[mapping.Source].ToString().Trim();
                                sourceValue = li(column.ColumnName, row, out _FunctionerrorMessage);
                                if (string.IsNullOrEmpty(_FunctionerrorMessage))
                                {
                                    break;
                                }

                                // Only a non-empty _FunctionerrorMessage from li adds the destination entry to
                                // values. Either way the loop stops at the first mapping whose
                                // destination matches this column.
                                values.Append(b.y.adx() + mapping.Destination + b.y.ady() + _FunctionerrorMessage);
                                break;
                            }

                        }
                        string fieldError = string.Empty;
                        // mm first runs on the value li returned; for most fields this result is
                        // final.
                        string fieldValue = mm(item, field, sourceValue, out fieldError);

                        // User name rewriting runs only when this first mm call produced text and
                        // the field's type name equals aee or aef.
                        if (!string.IsNullOrEmpty(fieldValue))
                        {
                            if ((field.GetFieldTypeName() == b.y.aee()) || (field.GetFieldTypeName() == b.y.aef()))
                            {
                                // he is an instance field loaded from the user template named in
                                // the task settings. It is reassigned from the domain template
                                // inside the loop below. The loop reads users through
                                // userMappings, so that reassignment does not change the list in
                                // use.
                                he = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.UserTemplateName, true, false);
                                // With no template or an empty user list, fieldValue from the
                                // first mm call stands.
                                if ((he != null) && (he.PermissionsMapping.UsersList.Count > 0))
                                {
                                    // Split keeps empty entries, so "a;;b" yields three names, the
                                    // middle one empty, and each is mapped and appended in order.
                                    string[] userNames = sourceValue.Split(';');
                                    List<Pelvera.DocKIT.Controls.MappingUsers> userMappings = he.PermissionsMapping.UsersList;
                                    string mappedName = string.Empty;
                                    string userId = string.Empty;
                                    StringBuilder mappedNames = new StringBuilder();
                                    string lookupResult = b.y.acc();
                                    for (int n = 0; n < userNames.Length; n++)
                                    {
                                        string userName = userNames[n];
                                        // mappedName is reset to the raw name on each step. It is
                                        // replaced by the Destination of the first mapping whose
                                        // trimmed Source equals the trimmed name, ignoring case.
                                        // With no match it keeps the untrimmed raw name. Example:
                                        // Source " Ann " with Destination "anna" turns "ann" into
                                        // "anna".
                                        using (List<Pelvera.DocKIT.Controls.MappingUsers>.Enumerator userEnumerator = userMappings.GetEnumerator())
                                        {
                                            while (userEnumerator.MoveNext())
                                            {
                                                Pelvera.DocKIT.Controls.MappingUsers userMapping = userEnumerator.Current;
                                                mappedName = userName;
                                                if (string.Equals(userMapping.Source.Trim(), userName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    mappedName = userMapping.Destination;
                                                    break;
                                                }
                                            }
                                        }
                                        // The mapped name is looked up by user name on the
                                        // destination list's web; only the returned status string
                                        // decides what happens next.
                                        lookupResult = _destinationList.GetWeb().FindUserId(mappedName, UserIDQueryType.UserName, ref userId);
                                        // A status equal to acc or aeg sends the name to the
                                        // domain mapping step; any other status keeps mappedName
                                        // from the user mapping.
                                        if (lookupResult == b.y.acc() || lookupResult == b.y.aeg())
                                        {
                                            he = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);
                                            // The domain step runs only when the domain template
                                            // loads and sourceValue is not empty. It starts again
                                            // from the raw userName, not the user-mapped name, so
                                            // a user mapping is dropped for names that reach this
                                            // point.
                                            if ((he != null) && !string.IsNullOrEmpty(sourceValue))
                                            {
                                                List<Pelvera.DocKIT.Controls.MappingDomains> domainMappings = he.PermissionsMapping.DomainsList;
                                                __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                                // accountParser splits the raw name into a domain
                                                // part and an account part, which are recombined
                                                // below.
                                                string domainName = accountParser.GetDomainName(userName);
                                                string accountName = accountParser.umsqI(userName);
                                                mappedName = userName;
                                                // The break leaves only the inner loop over
                                                // comma-separated sources, so later domain mappings
                                                // are still checked and the last one that matches
                                                // decides mappedName. Example: Source "corp, old"
                                                // with Destination "new" matches domain "OLD" and
                                                // gives "new" + zr + account. If Destination
                                                // contains Ќ, the account comes first, joined by
                                                // aea.
                                                foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in domainMappings)
                                                {
                                                    string[] sourceDomains = domainMapping.Source.Split(',');
                                                    for (int j = 0; j < sourceDomains.Length; j++)
                                                    {
                                                        string sourceDomain = sourceDomains[j];
                                                        if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            if (domainMapping.Destination.Contains(b.y.Ќ()))
                                                            {
                                                                mappedName = accountName + b.y.aea() + domainMapping.Destination;
                                                            }
                                                            else
                                                            {
                                                                mappedName = domainMapping.Destination + b.y.zr() + accountName;
                                                            }
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        // Each mapped name is followed by aeh, so the joined text
                                        // holds one entry per input name, empty ones included.
                                        mappedNames.Append(mappedName + b.y.aeh());
                                    }
                                    // mm runs again on the rewritten names with trailing ';'
                                    // characters trimmed, replacing both fieldValue and fieldError
                                    // from the first call.
                                    fieldValue = mm(item, field, mappedNames.ToString().TrimEnd(';'), out fieldError);
                                }
                            }
                        }

                        // CheckRequiredValue still receives the value li returned, not the
                        // rewritten names.
                        CheckRequiredValue(field, sourceValue, fieldError, fieldValue, values, ref hasErrors);
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                            b.y.zf(), b.y.ahq(), ex.Message
                                           );
                    }
                }
                if (values.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return values.ToString();
                }
            }
            catch (Exception ex)
            {
                // A failure outside the per-column try is logged and ends in the empty return
                // below.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    b.y.zf(), b.y.ahq(), ex.Message
                                   );
            }
            return string.Empty;
        }
        /// <summary>
        /// Stages the created date and then the modified date on item, each only when its Import
        /// flag in _taskSettings.Metadata is set. Each pass picks its date by the configured option
        /// and may swap in an alternate date for task type aec. It stores its message in RHTEP or
        /// ir, with hk or hl marking a real error, and writes the field only when the item's GetWeb
        /// check passes. The passes share the hn flag, which each resets at its start.
        /// </summary>
        private void UpdateSystemDates(RemoteSiteModel.ExportItem item)
        {
            if (_taskSettings.Metadata.ImportFileCreatedDate)
            {
                string createdError = "";
                createdError = "";
                string createdText = string.Empty;
                // hn, hk and RHTEP are instance fields reset here so that a previous item's
                // created-date outcome is not kept; hk and RHTEP are the created-date outputs.
                hn = false;
                hk = false;
                RHTEP = "";
                DateTime baseDate = DateTime.MinValue;
                // A non-empty result from CheckServiceStatusForSystemDate skips all created-date handling. The error is
                // only recorded in the else branch.
                createdError = this.CheckServiceStatusForSystemDate(true, true);

                if (string.IsNullOrEmpty(createdError))
                {
                    // This seeds createdDateUtc from DateTime.MinValue, so only the Original cases below
                    // replace it with a real date from the item. The check further down relies on
                    // that.
                    createdDateUtc = baseDate;

                    // createdDate is an instance field. The cases below that set it leave
                    // createdDateUtc at MinValue, so their date is written through the computed
                    // branch.
                    Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions options = _taskSettings.Metadata.FileCreatedDateOptions;
                    switch (options)
                    {
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.CurrentClientDateTime:
                            createdDate = DateTime.Now;
                            break;
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.SpecificDate:
                            {
                                createdDate = DateTime.MinValue;
                                try
                                {
                                    // The SpecificDate text is parsed with the current culture. On
                                    // failure createdDate becomes the current time and the error
                                    // carries the text, so the alternate-date step below can still
                                    // replace it.
                                    createdDate = DateTime.Parse(_taskSettings.Metadata.FileCreatedDate, CultureInfo.CurrentCulture);
                                }
                                catch (Exception ex)
                                {
                                    createdError = b.y.afk() + ex.Message + b.y.afl() + _taskSettings.Metadata.FileCreatedDate + b.y.afm();
                                    createdDate = DateTime.Now;
                                }
                                break;
                            }
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.ExternalField:
                            {
                                // createdDate starts at the current time; when it is null it stays
                                // so and no error is recorded.
                                createdDate = DateTime.Now;
                                if (it != null)
                                {
                                    // The column check is made on ImportedMetadataTable while the
                                    // value is read from it. When the column is missing, the
                                    // current time as text is parsed instead and the error is
                                    // recorded. If that parse throws, the catch below replaces
                                    // this error with the parse error.
                                    if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FileCreatedDate))
                                    {
                                        createdText = it[_taskSettings.Metadata.FileCreatedDate].ToString();
                                    }
                                    else
                                    {
                                        createdText = DateTime.Now.ToString();
                                        createdError = b.y.aek() + _taskSettings.Metadata.FileCreatedDate + b.y.ael();
                                    }
                                    // The pattern is DateFormat, then aam, then TimeFormat. Only
                                    // when the whole pattern trims to empty is the text parsed
                                    // loosely with the current culture. Otherwise ParseExact needs
                                    // the text to match the full pattern under invariant culture,
                                    // so a text holding only a date fails once TimeFormat adds a
                                    // time part.
                                    string dateFormat = _taskSettings.Lookup.DateFormat + b.y.aam() + _taskSettings.Lookup.TimeFormat;
                                    try
                                    {
                                        if (dateFormat.Trim() == "")
                                        {
                                            createdDate = DateTime.Parse(createdText, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            createdDate = DateTime.ParseExact(createdText, dateFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A parse failure falls back to the current time and
                                        // records the field name, the exception message and the
                                        // quoted text.
                                        createdError = b.y.adk() + _taskSettings.Metadata.FileCreatedDate + b.y.afn() + ex.Message + b.y.aam() + Pelvera.Windows.Application.Text.StringFormat.Quotes(createdText);
                                        createdDate = DateTime.Now;
                                    }
                                }
                                break;
                            }
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.OriginalClientDateTime:
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.OriginalServerDateTime:
                            {
                                string message = "";
                                try
                                {
                                    // Only the two Original options read the date from the item.
                                    // If the read fails, createdDateUtc goes back to MinValue, so the
                                    // computed-date branch is taken when writing.
                                    createdDateUtc = item.GetTimeCreated();
                                }
                                catch (Exception ex)
                                {
                                    createdError = b.y.afk() + ex.Message + b.y.afl() + message + b.y.afm();
                                    createdDateUtc = DateTime.MinValue;
                                }
                                break;
                            }
                        default:
                            {
                                // An option not handled above leaves createdDate unchanged and only
                                // reports the option name as an error.
                                createdError = b.y.aeu() + _taskSettings.Metadata.FileCreatedDateOptions.ToString() + b.y.afo();
                                break;
                            }
                    }
                    // The alternate created date applies only when _taskType equals aec and hd is set.
                    // It is tried after any error from the chosen option.
                    if ((!string.IsNullOrEmpty(createdError) && hd != null) && (_taskType == b.y.aec()))
                    {
                        // adz is compared case-insensitively; any other alternate text is treated
                        // as a date to parse with the current culture.
                        if (!string.Equals(hd.MetadataSettings.AlternateFileCreatedDate, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            createdDate = DateTime.MinValue;
                            try
                            {
                                // Success clears the error so the step below can record the aeo
                                // note and set hn. Traced through: a failed SpecificDate parse on
                                // an aec task with a parseable alternate ends with createdDate set
                                // to the alternate, RHTEP holding the note and hk false.
                                createdDate = DateTime.Parse(hd.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                                createdError = string.Empty;
                            }
                            catch (Exception ex)
                            {
                                // If the alternate date cannot be parsed, createdDate stays MinValue
                                // and the error stands. hn stays false, so the error is wrapped by
                                // lf and hk is set.
                                createdDate = DateTime.MinValue;
                                createdError = b.y.afk() + ex.Message + b.y.afl() + hd.MetadataSettings.AlternateFileCreatedDate + b.y.afp();
                            }
                            if (string.IsNullOrEmpty(createdError))
                            {
                                createdError = b.y.aeo() + hd.MetadataSettings.AlternateFileCreatedDate + b.y.afq();
                                hn = true;
                            }
                        }
                        else
                        {
                            // When the alternate setting equals adz, createdDate is left as computed.
                            // Only a note carrying today's short date is recorded, and hn marks it
                            // as informational.
                            hn = true;
                            createdError = b.y.aeo() + DateTime.Now.ToShortDateString()  + b.y.afq();
                        }

                    }
                    // hn decides how a non-empty message is stored: as is for notes from the
                    // alternate-date step, or wrapped by lf with afr and flagged in hk for real
                    // errors.
                    if (!string.IsNullOrEmpty(createdError))
                    {
                        if (hn)
                        {
                            RHTEP = createdError;
                        }
                        else
                        {
                            RHTEP = lf(b.y.afr(), createdError);
                            hk = true;
                        }

                    }

                    // The date is written only when this check on the item's GetWeb passes. Errors
                    // and flags set above are recorded either way.
                    if (item.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        // The field is looked up by acb, the same name passed to
                        // SetSpecialFieldValue below, and both branches format their date with
                        // afs.
                        RemoteSiteModel.RemoteListField createdField = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.acb());
                        // Equality with DateTime.MinValue is what picks the branch. When createdDateUtc
                        // still holds the value derived from baseDate, the computed createdDate is
                        // written with Unspecified kind. When it holds the item's own value from
                        // the Original cases, that value is written as UTC.
                        if (createdDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            // The kind on _destinationList is switched only for this one write and put back to
                            // Utc right after. Later writes through _destinationList therefore keep assuming
                            // UTC.
                            _destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
                            item.StageMetadataValue(createdField, createdDate.ToString(b.y.afs()));
                            item.SetSpecialFieldValue(b.y.acb(), DateTimeKind.Unspecified);
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                        }
                        else
                        {
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                            item.StageMetadataValue(createdField, createdDateUtc.ToString(b.y.afs()));
                            item.SetSpecialFieldValue(b.y.acb(), DateTimeKind.Utc);
                        }
                    }
                }
                else
                {
                    // A failed service check skips the date entirely and stores its message
                    // wrapped by lf, with hk set; createdDate and createdDateUtc are left
                    // untouched.
                    hk = true;
                    RHTEP = lf(b.y.afr(), createdError);
                }
            }
            // The modified-date pass repeats the created-date steps with hp as the computed date,
            // hq as the item's own value, ir as the message and hl as the error flag, and writes
            // to the field named Р. The service check is called with false as its second argument
            // instead of true.
            if (_taskSettings.Metadata.ImportFileModifiedDate)
            {
                string modifiedText = "";
                string modifiedError = "";

                // hn is reset again, so a note from the created-date pass does not make a
                // modified-date error look like a note.
                hn = false;
                hl = false;
                ir = "";
                modifiedError = this.CheckServiceStatusForSystemDate(true, false);
                if (string.IsNullOrEmpty(modifiedError))
                {
                    // Only the Original cases assign hq in this method; the write below compares
                    // hq with DateTime.MinValue to choose between hp and hq.
                    switch (_taskSettings.Metadata.FileModifiedDateOptions)
                    {
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.CurrentClientDateTime:
                            hp = DateTime.Now;
                            break;
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.SpecificDate:
                            {
                                hp = DateTime.MinValue;
                                try
                                {
                                    hp = DateTime.Parse(_taskSettings.Metadata.FileModifiedDate, CultureInfo.CurrentCulture);
                                }
                                catch (Exception ex)
                                {
                                    modifiedError = b.y.afk() + ex.Message + b.y.afl() + _taskSettings.Metadata.FileModifiedDate + b.y.afm();
                                    hp = DateTime.Now;
                                }
                                break;
                            }
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.ExternalField:
                            {
                                // As for the created date, hp stays at the current time with no
                                // error when it is null.
                                hp = DateTime.Now;
                                if (it != null)
                                {
                                    if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FileModifiedDate))
                                    {
                                        modifiedText = it[_taskSettings.Metadata.FileModifiedDate].ToString();
                                    }
                                    else
                                    {
                                        modifiedText = DateTime.Now.ToString();
                                        modifiedError = b.y.aek() + _taskSettings.Metadata.FileModifiedDate + b.y.ael();
                                    }
                                    // Same pattern rule as for the created date: blank means a
                                    // loose current-culture parse, anything else an exact
                                    // invariant-culture match.
                                    string dateFormat = _taskSettings.Lookup.DateFormat + b.y.aam() + _taskSettings.Lookup.TimeFormat;
                                    try
                                    {
                                        if (dateFormat.Trim() == "")
                                        {
                                            hp = DateTime.Parse(modifiedText, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            hp = DateTime.ParseExact(modifiedText, dateFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        modifiedError = b.y.adk() + _taskSettings.Metadata.FileModifiedDate + b.y.afn() + ex.Message + b.y.aam() + Pelvera.Windows.Application.Text.StringFormat.Quotes(modifiedText);
                                        hp = DateTime.Now;
                                    }
                                }
                                break;
                            }
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.OriginalClientDateTime:
                        case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.OriginalServerDateTime:
                            {
                                string message = "";
                                try
                                {
                                    // On failure hq is set to MinValue, which makes the write
                                    // below use hp instead of the item's value.
                                    hq = item.GetTimeModified();
                                }
                                catch (Exception ex)
                                {
                                    modifiedError = b.y.afk() + ex.Message + b.y.afl() + message + b.y.afm();
                                    hq = DateTime.MinValue;
                                }
                                break;
                            }
                        default:
                            {
                                // An unhandled option leaves hp unchanged and records the option
                                // name with the aft suffix.
                                modifiedError = b.y.aeu() + _taskSettings.Metadata.FileModifiedDateOptions.ToString() + b.y.aft();
                                break;
                            }
                    }
                    // Same alternate-date rule as for the created date, using
                    // AlternateFileModifiedDate and the afu suffix; a successful parse or adz
                    // makes the message a note and sets hn.
                    if ((!string.IsNullOrEmpty(modifiedError) && hd != null)  && (_taskType == b.y.aec()))
                    {
                        if (!string.Equals(hd.MetadataSettings.AlternateFileModifiedDate, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            hp = DateTime.MinValue;
                            try
                            {
                                hp = DateTime.Parse(hd.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                modifiedError = string.Empty;
                            }
                            catch (Exception ex)
                            {
                                hp = DateTime.MinValue;
                                modifiedError = b.y.afk() + ex.Message + b.y.afl() + hd.MetadataSettings.AlternateFileModifiedDate + b.y.afp();
                            }
                            if (string.IsNullOrEmpty(modifiedError))
                            {
                                modifiedError = b.y.aeo() + hd.MetadataSettings.AlternateFileModifiedDate + b.y.afu();
                                hn = true;
                            }
                        }
                        else
                        {
                            hn = true;
                            modifiedError = b.y.aeo() + DateTime.Now.ToShortDateString()  + b.y.afu();
                        }

                    }
                    // Messages from the alternate step are stored as is in ir; others are wrapped
                    // by lf with afv and flagged in hl.
                    if (!string.IsNullOrEmpty(modifiedError))
                    {
                        if (hn)
                        {
                            ir = modifiedError;
                        }
                        else
                        {
                            ir = lf(b.y.afv(), modifiedError);
                            hl = true;
                        }

                    }

                    if (item.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        RemoteSiteModel.RemoteListField modifiedField = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.Р());
                        // As in the created-date write, the kind is switched to Unspecified only
                        // while the computed hp is staged and is then set back to Utc; a
                        // non-MinValue hq is written as UTC.
                        if (hq.CompareTo(DateTime.MinValue) == 0)
                        {
                            _destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
                            item.StageMetadataValue(modifiedField, hp.ToString(b.y.afs()));
                            item.SetSpecialFieldValue(b.y.Р(), DateTimeKind.Unspecified);
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                        }
                        else
                        {
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                            item.StageMetadataValue(modifiedField, hq.ToString(b.y.afs()));
                            item.SetSpecialFieldValue(b.y.Р(), DateTimeKind.Utc);
                        }
                    }
                }
                else
                {
                    // A failed service check skips the modified date and stores its message
                    // wrapped by lf, with hl set.
                    ir = lf(b.y.afv(), modifiedError);
                    hl = true;
                }

            }
          }
    }
}
