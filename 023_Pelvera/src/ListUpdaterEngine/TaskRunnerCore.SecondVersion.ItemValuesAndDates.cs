/*
 * Fills in the field values of an item bound for a destination list from mapped source data, and
 * sets the item's created and modified dates. BuildMappedValues and ik both walk one of two cached
 * column lists. They skip excluded, repeated or filtered fields, get each value through ii, and
 * pass it to CheckRequiredValue, which appends messages and may set updated. ik also reads values
 * from the row through jy and resolves user names through the user and domain mapping templates.
 * Both switch the destination list's DateTimeKind to Local while they work and set it back to Utc
 * in finally. il picks the created and modified dates, records the outcome in the shared fields
 * dj, dg, dh, RHTEP and em, and stages each date on the item.
 */
using System;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : f, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// For each column of the chosen list, finds the field and the mapping Source text and
        /// hands them to ii and CheckRequiredValue. It returns the messages gathered across all
        /// columns, or string.Empty when there are none. updated starts false and changes only
        /// through CheckRequiredValue.
        /// </summary>
        private string BuildMappedValues(RemoteSiteModel.ExportItem item, DataRow row, out bool updated, bool alternateColumns)
        {
            StringBuilder messages = new StringBuilder();
            updated = false;
            RemoteSiteModel.RemoteListField field = null;
            // Each field is handled at most once per call. If two columns point to the same field,
            // only the first column in list order is used.
            System.Collections.Generic.List<RemoteSiteModel.RemoteListField> processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            System.Collections.Generic.List<DataColumn> columns;
            string sourceColumn;
            string source;
            string fieldInfo;
            string fieldValue;
            string result;
            try
            {
                // Dates are handled with the Local kind during mapping. The finally block sets Utc
                // back on every exit, including the return inside this try and the path through
                // the outer catch.
                _destinationList.SetDateTimeKind(DateTimeKind.Local);
                UUlxKZ = false;
                columns = null;
                // alternateColumns selects _listCache.ayf and otherwise _listCache.aye. In both
                // cases the field for each column comes from _listCache.FieldsByColumn.
                if (alternateColumns)
                    columns = _listCache.ayf;
                else
                    columns = _listCache.aye;
                foreach (DataColumn column in columns)
                {
                    try
                    {
                        // If this lookup or any later step for the column throws, the inner catch
                        // logs it and the loop goes on with the next column. Messages appended
                        // earlier are kept.
                        field = _listCache.FieldsByColumn[column];
                        // A column is skipped when its field is null, when its display name equals
                        // a.y.aek(), or when its internal name equals any of ten other a.y strings
                        // (case-insensitive, invariant culture). It is also skipped when the field
                        // was already handled, when ij(item, field) is true, or when the task type
                        // is a.y.um() and gn does not hold the column name.
                        if (field == null ||
                            string.Compare(a.y.aek(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Σ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ahl(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ua(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Ί(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Ώ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Ї(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Υ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ajb(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ade(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Λ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            processedFields.Contains(field) || ij(item, field) || (_taskType == a.y.um() && !gn.Contains(column.ColumnName))) continue;
                        // The field is recorded only after every skip check has passed, so a
                        // skipped column does not block a later column that maps to the same
                        // field.
                        processedFields.Add(field);
                        sourceColumn = string.Empty;
                        // Every mapping whose Destination equals the column name, ignoring case,
                        // overwrites sourceColumn, so the last match wins. When no mapping
                        // matches, sourceColumn stays empty.
                        foreach (MappingColumns mapping in cz.ColumnMapping.Columns)
                        {
                            if (string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                source = mapping.Source.Trim();
                                sourceColumn = source;
                            }
                        }
                        fieldInfo = string.Empty;
                        fieldValue = string.Empty;
                        // ii is given the trimmed mapping Source text itself, not a cell value
                        // read from row. It returns the field value and gives fieldInfo through
                        // its out parameter.
                        fieldValue = ii(item, field, sourceColumn, out fieldInfo);
                        // CheckRequiredValue appends to messages and may set updated. Both are shared across
                        // the whole column loop.
                        CheckRequiredValue(field, sourceColumn, fieldInfo, fieldValue, messages, ref updated);
                    }
                    catch (Exception ex)
                    {
                        // The same a.y.xr()/a.y.amg() pair is used as in the outer catch, so a
                        // failed column and a failed call are logged alike.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xr(), a.y.amg(), ex.Message);
                    }
                }
                if (messages.Length == 0)
                {
                    result = string.Empty;
                }
                else
                {
                    result = messages.ToString();
                }
                return result;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xr(), a.y.amg(), ex.Message);
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            // This line runs only after the outer catch has logged an error, so a failure returns
            // the same empty string as a run with no messages.
            return string.Empty;
        }
        /// <summary>
        /// Follows the same column walk as BuildMappedValues, but reads each value from the row
        /// through jy and always requires the column name in HCi25. For fields of two type names it
        /// also rewrites the value by resolving each user name through the user template,
        /// FindUserId and the domain template.
        /// </summary>
        private string ik(RemoteSiteModel.ExportItem item, DataRow row, out bool updated, bool alternateColumns)
        {
            StringBuilder messages = new StringBuilder();
            updated = false;
            RemoteSiteModel.RemoteListField field = null;
            System.Collections.Generic.List<RemoteSiteModel.RemoteListField> processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            MappingColumns defaultMapping = null;
            System.Collections.Generic.List<DataColumn> columns;
            string sourceValue;
            string fieldInfo;
            string fieldValue;
            string[] userNames;
            System.Collections.Generic.List<MappingUsers> usersList;
            string userName;
            string userId;
            StringBuilder resolvedUsers;
            string lookupResult;
            System.Collections.Generic.List<MappingDomains> domainsList;
            __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser;
            string domainName;
            string accountName;
            string[] sourceDomains;
            string result;
            try
            {
                // This is the same Local-while-mapping bracket as above. The finally block
                // restores Utc whether the method returns the messages or the empty string from
                // the outer catch.
                _destinationList.SetDateTimeKind(DateTimeKind.Local);
                UUlxKZ = false;
                columns = new System.Collections.Generic.List<DataColumn>();
                if (alternateColumns)
                    columns = _listCache.ayf;
                else
                    columns = _listCache.aye;
                foreach (DataColumn column in columns)
                {
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        // The skip list matches BuildMappedValues except for the last test. Here a
                        // column name missing from HCi25 is skipped whatever the task type is.
                        if (field == null ||
                            string.Compare(a.y.aek(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Σ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ahl(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ua(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Ί(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Ώ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Ї(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Υ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ajb(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.ade(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(a.y.Λ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            processedFields.Contains(field) || ij(item, field) || !HCi25.Contains(column.ColumnName)) continue;
                        processedFields.Add(field);
                        sourceValue = string.Empty;
                        // Only the first mapping whose destination matches is used, because every
                        // path out of the if breaks. jy leaves any read problem in _FunctionerrorMessage, and
                        // that text is added to messages.
                        foreach (MappingColumns mapping in cz.ColumnMapping.Columns)
                        {
                            if (string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                row[mapping.Source].ToString().Trim();
                                // jy receives the destination column name and the whole row, not
                                // mapping.Source. If no mapping matches the column, jy is not
                                // called and sourceValue stays empty.
                                sourceValue = jy(column.ColumnName, row, out _FunctionerrorMessage);
                                if (string.IsNullOrEmpty(_FunctionerrorMessage)) break;
                                messages.Append(a.y.ajc() + mapping.Destination + a.y.ajd() + _FunctionerrorMessage);
                                break;
                            }
                        }
                        fieldInfo = string.Empty;
                        fieldValue = string.Empty;
                        // ii first turns the raw source text into a field value. Only a non-empty
                        // result goes on to user resolution; an empty one goes straight to
                        // CheckRequiredValue.
                        fieldValue = ii(item, field, sourceValue, out fieldInfo);
                        if (!string.IsNullOrEmpty(fieldValue) && defaultMapping != null)
                        {
                            if (string.Equals(defaultMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (string.Equals(defaultMapping.DefaultValue, a.y.aje(), StringComparison.InvariantCultureIgnoreCase)) continue;
                                sourceValue = defaultMapping.DefaultValue.Trim();
                            }
                            fieldValue = ii(item, field, sourceValue, out fieldInfo);
                        }
                        if (!string.IsNullOrEmpty(fieldValue))
                        {
                            // Only fields whose type name equals a.y.tg() or a.y.ajg() have their
                            // users resolved. All other fields keep the first value from ii.
                            if (field.GetFieldTypeName() == a.y.tg() || field.GetFieldTypeName() == a.y.ajg())
                            {
                                // The user template is loaded again for each such column into the
                                // field da. The domain lookup further down replaces da with the
                                // domain template.
                                da = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.UserTemplateName, true, false);
                                if (da != null && da.PermissionsMapping.UsersList.Count > 0)
                                {
                                    // Each entry of the source text is resolved on its own. For
                                    // example "one;two" gives two entries. Entries keep any
                                    // surrounding spaces and are trimmed only for the comparison
                                    // with the mapping Source.
                                    userNames = sourceValue.Split(';');
                                    usersList = da.PermissionsMapping.UsersList;
                                    userName = string.Empty;
                                    userId = string.Empty;
                                    resolvedUsers = new StringBuilder();
                                    lookupResult = a.y.afd();
                                    foreach (string sourceUser in userNames)
                                    {
                                        // userName is reset to the raw entry on every pass. It
                                        // becomes the Destination of the first mapping whose
                                        // trimmed Source matches, ignoring case. With no match it
                                        // stays the raw entry.
                                        foreach (MappingUsers userMapping in usersList)
                                        {
                                            userName = sourceUser;
                                            if (string.Equals(userMapping.Source.Trim(), sourceUser.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                userName = userMapping.Destination;
                                                break;
                                            }
                                        }
                                        // FindUserId checks the name against the destination web
                                        // and fills userId by ref. Only the returned code decides
                                        // what happens next.
                                        lookupResult = _destinationList.GetWeb().FindUserId(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ToValidateUser, ref userId);
                                        // The codes a.y.afd() and a.y.ajh() send the entry on to
                                        // the domain template. Any other code keeps the name found
                                        // through the user mapping.
                                        if (lookupResult == a.y.afd() || lookupResult == a.y.ajh())
                                        {
                                            da = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);
                                            // This test is on the whole sourceValue, not on the
                                            // current entry.
                                            if (da != null && !string.IsNullOrEmpty(sourceValue))
                                            {
                                                domainsList = da.PermissionsMapping.DomainsList;
                                                accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                                // The domain and account parts come from the
                                                // original entry. userName is then reset to that
                                                // entry, so a Destination found through the user
                                                // mapping is dropped on this path.
                                                domainName = accountParser.GetDomainName(sourceUser);
                                                accountName = accountParser.umsqI(sourceUser);
                                                userName = sourceUser;
                                                // The break below leaves only the loop over one
                                                // mapping's comma-separated domains. The outer loop
                                                // goes on, so a later mapping that also matches
                                                // overwrites userName. With no match the raw entry
                                                // stays.
                                                foreach (MappingDomains domainMapping in domainsList)
                                                {
                                                    sourceDomains = domainMapping.Source.Split(',');
                                                    foreach (string sourceDomain in sourceDomains)
                                                    {
                                                        if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            // If the mapping Destination contains a.y.Ё(), the
                                                            // account name goes first, joined by a.y.yi().
                                                            // Otherwise the Destination goes first, joined by
                                                            // a.y.yh().
                                                            if (domainMapping.Destination.Contains(a.y.Ё()))
                                                            {
                                                                userName = accountName + a.y.yi() + domainMapping.Destination;
                                                                break;
                                                            }
                                                            else
                                                            {
                                                                userName = domainMapping.Destination + a.y.yh() + accountName;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        // Every entry is appended, whether it was resolved or left
                                        // unchanged, each followed by a.y.aji().
                                        resolvedUsers.Append(userName + a.y.aji());
                                    }
                                    // Trailing ';' characters are trimmed from the joined names
                                    // before ii is run again. This call replaces both fieldValue
                                    // and fieldInfo.
                                    fieldValue = ii(item, field, resolvedUsers.ToString().TrimEnd(new[] { ';' }), out fieldInfo);
                                }
                            }
                        }
                        // CheckRequiredValue receives the source text read from the row, not the
                        // resolved user list, together with the latest fieldValue.
                        CheckRequiredValue(field, sourceValue, fieldInfo, fieldValue, messages, ref updated);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xr(), a.y.amg(), ex.Message);
                    }
                }
                if (messages.Length == 0)
                {
                    result = string.Empty;
                }
                else
                {
                    result = messages.ToString();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xr(), a.y.amg(), ex.Message);
                // After an outer failure the caller gets string.Empty, the same result as a run
                // without messages.
                return string.Empty;
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            return result;
        }
        /// <summary>
        /// Sets the created and modified dates of an item. Each date goes through the same steps:
        /// check with CheckServiceStatusForSystemDate, pick a value by option, fall back to an alternate on error, record
        /// the error, then write it when the item's check passes.
        /// </summary>
        private void il(RemoteSiteModel.ExportItem item)
        {
            string createdText;
            string createdError;
            DateTime minDate;
            string createdFormat;
            string createdSource;
            RemoteSiteModel.RemoteListField createdField;
            string modifiedText;
            string modifiedError;
            string modifiedFormat;
            string modifiedSource;
            RemoteSiteModel.RemoteListField modifiedField;
            // When ImportFileCreatedDate is off, this block is skipped entirely and dj, dg and
            // RHTEP keep their values from earlier calls.
            if (_taskSettings.Metadata.ImportFileCreatedDate)
            {
                createdText = "";
                createdError = "";
                // The created-date flags and message are reset at the start of each call. dj is
                // set only by the alternate-date handling below, and dg only where the message is
                // passed through jv.
                dj = false;
                dg = false;
                RHTEP = "";
                minDate = DateTime.MinValue;
                // The second argument is true here and false in the modified-date block. A
                // non-empty result skips the choice of value and the write, and the else branch at
                // the end reports it.
                createdError = CheckServiceStatusForSystemDate(true, true);
                if (string.IsNullOrEmpty(createdError))
                {
                    // minDate is always MinValue here. Setting createdDateUtc to it marks that no
                    // source-document date was read, and the write step further down depends on
                    // that.
                    createdDateUtc = minDate;
                    SystemDateUpdateOptions createdOption = _taskSettings.Metadata.FileCreatedDateOptions;
                    // Every option except CurrentItem and SourceDocument sets createdDate. Those
                    // two set createdDateUtc instead.
                    switch (createdOption)
                    {
                        case SystemDateUpdateOptions.Now:
                            createdDate = DateTime.Now;
                            break;
                        case SystemDateUpdateOptions.SpecificDate:
                            createdDate = DateTime.MinValue;
                            try
                            {
                                // The stored setting is parsed with the current culture. If
                                // parsing fails, the error is recorded and the date falls back to
                                // DateTime.Now.
                                createdDate = DateTime.Parse(_taskSettings.Metadata.FileCreatedDate, CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                string[] parts = new string[5];
                                parts[0] = a.y.akj();
                                parts[1] = ex.Message;
                                parts[2] = a.y.akk();
                                parts[3] = _taskSettings.Metadata.FileCreatedDate;
                                parts[4] = a.y.yt();
                                createdError = string.Concat(parts);
                                createdDate = DateTime.Now;
                            }
                            break;
                        case SystemDateUpdateOptions.MappedColumn:
                            // DateTime.Now is set first, so a null en leaves the date at the
                            // current time with no error recorded.
                            createdDate = DateTime.Now;
                            if (en != null)
                            {
                                // The column is looked up in ImportedMetadataTable, but the value
                                // is read from en. If the column is missing, the current time as
                                // text is used and an error is recorded.
                                if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FileCreatedDate))
                                {
                                    createdText = en[_taskSettings.Metadata.FileCreatedDate].ToString();
                                }
                                else
                                {
                                    createdText = DateTime.Now.ToString();
                                    createdError = string.Concat(a.y.yo(), _taskSettings.Metadata.FileCreatedDate, a.y.yp());
                                }
                                // The pattern is DateFormat plus a.y.zd() plus TimeFormat. Parse
                                // with the current culture is used only when this combined text
                                // trims to empty. Otherwise ParseExact with the invariant culture
                                // must match the cell text's layout exactly, or it throws.
                                createdFormat = string.Concat(_taskSettings.Lookup.DateFormat, a.y.zd(), _taskSettings.Lookup.TimeFormat);
                                try
                                {
                                    if (createdFormat.Trim() == "")
                                    {
                                        createdDate = DateTime.Parse(createdText, CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        createdDate = DateTime.ParseExact(createdText, createdFormat.Trim(), CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A parse failure replaces any earlier missing-column error
                                    // with this parse message and sets the date to DateTime.Now.
                                    string[] parts = new string[6];
                                    parts[0] = a.y.ys();
                                    parts[1] = _taskSettings.Metadata.FileCreatedDate;
                                    parts[2] = a.y.akl();
                                    parts[3] = ex.Message;
                                    parts[4] = a.y.zd();
                                    parts[5] = StringFormat.Quotes((object)createdText);
                                    createdError = string.Concat(parts);
                                    createdDate = DateTime.Now;
                                }
                            }
                            break;
                        case SystemDateUpdateOptions.CurrentItem:
                        case SystemDateUpdateOptions.SourceDocument:
                            createdSource = "";
                            try
                            {
                                // Only createdDateUtc is set from the source document. createdDate keeps its
                                // earlier value, and the non-MinValue branch below writes createdDateUtc.
                                createdDateUtc = item.GetTimeCreated();
                            }
                            catch (Exception ex)
                            {
                                string[] parts = new string[5];
                                parts[0] = a.y.akj();
                                parts[1] = ex.Message;
                                parts[2] = a.y.akk();
                                parts[3] = createdSource;
                                parts[4] = a.y.yt();
                                createdError = string.Concat(parts);
                                createdDateUtc = DateTime.MinValue;
                            }
                            break;
                        default:
                            // An unrecognised option records an error and leaves createdDate as it
                            // was.
                            createdError = string.Concat(a.y.ajt(), _taskSettings.Metadata.FileCreatedDateOptions.ToString(), a.y.akm());
                            break;
                    }
                    // The alternate date is tried only when there is an error, cz is not null and
                    // the task type is a.y.um(). In every other case the error is reported as a
                    // failure.
                    if (!string.IsNullOrEmpty(createdError) && cz != null && _taskType == a.y.um())
                    {
                        // If the alternate is not equal to a.y.aje(), it is parsed. On success the
                        // error is replaced by a notice naming the alternate, and dj is set. On
                        // failure createdDate becomes MinValue and the error stays, with dj false.
                        if (!string.Equals(cz.MetadataSettings.AlternateFileCreatedDate, a.y.aje(),
                            StringComparison.InvariantCultureIgnoreCase))
                        {
                            createdDate = DateTime.MinValue;
                            try
                            {
                                createdDate = DateTime.Parse(cz.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                                createdError = string.Empty;
                            }
                            catch (Exception ex)
                            {
                                createdDate = DateTime.MinValue;
                                string[] parts = new string[5];
                                parts[0] = a.y.akj();
                                parts[1] = ex.Message;
                                parts[2] = a.y.akk();
                                parts[3] = cz.MetadataSettings.AlternateFileCreatedDate;
                                parts[4] = a.y.akn();
                                createdError = string.Concat(parts);
                            }
                            if (string.IsNullOrEmpty(createdError))
                            {
                                createdError = string.Concat(a.y.ajn(), cz.MetadataSettings.AlternateFileCreatedDate, a.y.ako());
                                dj = true;
                            }
                        }
                        else
                        {
                            // Here createdDate is left as the switch set it, and the notice names
                            // today's short date.
                            dj = true;
                            createdError = string.Concat(a.y.ajn(), DateTime.Now.ToShortDateString(), a.y.ako());
                        }
                    }
                    if (!string.IsNullOrEmpty(createdError))
                    {
                        // A notice (dj set) is stored unchanged. Any other error is wrapped by jv
                        // with a.y.akp() and marks dg.
                        if (dj)
                        {
                            RHTEP = createdError;
                        }
                        else
                        {
                            RHTEP = jv(a.y.akp(), createdError);
                            dg = true;
                        }
                    }
                    // The date is staged only when this check on the item's web returns true. The
                    // message above is recorded in either case.
                    if (item.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        // The field is found by the same a.y.ahl() string that the mapping methods
                        // skip by internal name.
                        createdField = _destinationList.GetListFields().GetByInternalNameOrTitle(a.y.ahl());
                        // A MinValue createdDateUtc means no source date was read. createdDate is written with
                        // the Unspecified kind so it is not shifted, and the kind is then set back
                        // to Utc.
                        if (createdDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            _destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
                            // The value is formatted with the a.y.akq() pattern and staged on the
                            // item through StageMetadataValue.
                            item.StageMetadataValue(createdField, createdDate.ToString(a.y.akq()));
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                        }
                        else
                        {
                            // The source-document date is written with the Utc kind, which also
                            // stays in place afterwards.
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                            item.StageMetadataValue(createdField, createdDateUtc.ToString(a.y.akq()));
                        }
                    }
                }
                else
                {
                    // A failed service check marks dg and wraps its message through jv. No created
                    // date is chosen or written.
                    dg = true;
                    RHTEP = jv(a.y.akp(), createdError);
                }
            }
            // This block mirrors the created-date block: dl holds the chosen date, dm the
            // source-document date, em the message and dh the failure flag. It runs independently
            // of the created-date option.
            if (_taskSettings.Metadata.ImportFileModifiedDate)
            {
                modifiedText = "";
                modifiedError = "";
                // dj is cleared again, so a notice from the created date does not mark the
                // modified-date message.
                dj = false;
                dh = false;
                em = "";
                modifiedError = CheckServiceStatusForSystemDate(true, false);
                if (string.IsNullOrEmpty(modifiedError))
                {
                    switch (_taskSettings.Metadata.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.Now:
                            dl = DateTime.Now;
                            break;
                        case SystemDateUpdateOptions.SpecificDate:
                            dl = DateTime.MinValue;
                            try
                            {
                                // As for the created date, the specific date is parsed with the
                                // current culture. On failure it falls back to DateTime.Now with
                                // an error.
                                dl = DateTime.Parse(_taskSettings.Metadata.FileModifiedDate, CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                string[] parts = new string[5];
                                parts[0] = a.y.akj();
                                parts[1] = ex.Message;
                                parts[2] = a.y.akk();
                                parts[3] = _taskSettings.Metadata.FileModifiedDate;
                                parts[4] = a.y.yt();
                                modifiedError = string.Concat(parts);
                                dl = DateTime.Now;
                            }
                            break;
                        case SystemDateUpdateOptions.MappedColumn:
                            dl = DateTime.Now;
                            if (en != null)
                            {
                                // The same rules apply: the column is checked in
                                // ImportedMetadataTable and read from en. A missing column gives
                                // the current time as text and an error.
                                if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FileModifiedDate))
                                {
                                    modifiedText = en[_taskSettings.Metadata.FileModifiedDate].ToString();
                                }
                                else
                                {
                                    modifiedText = DateTime.Now.ToString();
                                    modifiedError = string.Concat(a.y.yo(), _taskSettings.Metadata.FileModifiedDate, a.y.yp());
                                }
                                modifiedFormat = string.Concat(_taskSettings.Lookup.DateFormat, a.y.zd(), _taskSettings.Lookup.TimeFormat);
                                try
                                {
                                    if (modifiedFormat.Trim() == "")
                                    {
                                        dl = DateTime.Parse(modifiedText, CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        dl = DateTime.ParseExact(modifiedText, modifiedFormat.Trim(), CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    string[] parts = new string[6];
                                    parts[0] = a.y.ys();
                                    parts[1] = _taskSettings.Metadata.FileModifiedDate;
                                    parts[2] = a.y.akl();
                                    parts[3] = ex.Message;
                                    parts[4] = a.y.zd();
                                    parts[5] = StringFormat.Quotes((object)modifiedText);
                                    modifiedError = string.Concat(parts);
                                    dl = DateTime.Now;
                                }
                            }
                            break;
                        case SystemDateUpdateOptions.CurrentItem:
                        case SystemDateUpdateOptions.SourceDocument:
                            modifiedSource = "";
                            try
                            {
                                // Here dm is not set to MinValue before the switch as
                                // createdDateUtc is, so only this call or its catch updates it.
                                dm = item.GetTimeModified();
                            }
                            catch (Exception ex)
                            {
                                string[] parts = new string[5];
                                parts[0] = a.y.akj();
                                parts[1] = ex.Message;
                                parts[2] = a.y.akk();
                                parts[3] = modifiedSource;
                                parts[4] = a.y.yt();
                                modifiedError = string.Concat(parts);
                                // A failure clears dm, so no earlier value is written for this
                                // item.
                                dm = DateTime.MinValue;
                            }
                            break;
                        default:
                            modifiedError = string.Concat(a.y.ajt(), _taskSettings.Metadata.FileModifiedDateOptions.ToString(), a.y.akr());
                            break;
                    }
                    // The alternate rule is the same, using AlternateFileModifiedDate. Its notice
                    // ends with a.y.aks() instead of a.y.ako().
                    if (!string.IsNullOrEmpty(modifiedError) && cz != null && _taskType == a.y.um())
                    {
                        if (!string.Equals(cz.MetadataSettings.AlternateFileModifiedDate, a.y.aje(),
                            StringComparison.InvariantCultureIgnoreCase))
                        {
                            dl = DateTime.MinValue;
                            try
                            {
                                dl = DateTime.Parse(cz.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                modifiedError = string.Empty;
                            }
                            catch (Exception ex)
                            {
                                dl = DateTime.MinValue;
                                string[] parts = new string[5];
                                parts[0] = a.y.akj();
                                parts[1] = ex.Message;
                                parts[2] = a.y.akk();
                                parts[3] = cz.MetadataSettings.AlternateFileModifiedDate;
                                parts[4] = a.y.akn();
                                modifiedError = string.Concat(parts);
                            }
                            if (string.IsNullOrEmpty(modifiedError))
                            {
                                modifiedError = string.Concat(a.y.ajn(), cz.MetadataSettings.AlternateFileModifiedDate, a.y.aks());
                                dj = true;
                            }
                        }
                        else
                        {
                            dj = true;
                            modifiedError = string.Concat(a.y.ajn(), DateTime.Now.ToShortDateString(), a.y.aks());
                        }
                    }
                    if (!string.IsNullOrEmpty(modifiedError))
                    {
                        // em and dh play the roles that RHTEP and dg play for the created date.
                        if (dj)
                        {
                            em = modifiedError;
                        }
                        else
                        {
                            em = jv(a.y.akt(), modifiedError);
                            dh = true;
                        }
                    }
                    if (item.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        // The modified field is found by a.y.ua(), also one of the internal names
                        // the mapping methods skip.
                        modifiedField = _destinationList.GetListFields().GetByInternalNameOrTitle(a.y.ua());
                        // Unlike createdDateUtc, dm is never reset at the start of this method. A value
                        // from an earlier item can still hold, and it makes this branch write that
                        // stale date.
                        if (dm.CompareTo(DateTime.MinValue) == 0)
                        {
                            _destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
                            item.StageMetadataValue(modifiedField, dl.ToString(a.y.akq()));
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                        }
                        else
                        {
                            _destinationList.SetDateTimeKind(DateTimeKind.Utc);
                            item.StageMetadataValue(modifiedField, dm.ToString(a.y.akq()));
                        }
                    }
                }
                else
                {
                    // A failed service check for the modified date is reported through jv and sets
                    // dh. No date is written.
                    em = jv(a.y.akt(), modifiedError);
                    dh = true;
                }
            }
        }
    }
}
