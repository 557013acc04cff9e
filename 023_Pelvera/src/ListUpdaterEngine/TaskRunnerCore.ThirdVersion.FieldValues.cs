/*
 * Fills the metadata of a document record, library folder or export item from one data row. It
 * walks the cached column list, looks up each column's bound field and skips fixed, duplicate or
 * excluded fields. For each remaining column, a builder picks a value: a row cell, a mapping's
 * source cell or text, or the result of ku. It applies that value through the ApplyFieldValue
 * overload for the item type. On error, three of the four builders retry with the mapping default,
 * then a user mapping, then a domain mapping. Each builder sets _destinationList to local time
 * first and back to UTC in its finally block, and the fallbacks overwrite the shared dx field.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace ListUpdaterEngine
{
    /// <summary>
    /// Applies the values of a data row to the fields of an existing item.
    /// </summary>
    public class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Returns the text that CheckRequiredValue gathered, or an empty string when there is none
        /// or when an exception escapes the column loop. Each column runs in its own try. An
        /// exception for one column is logged, that column's CheckRequiredValue call is never
        /// reached, and later columns still run.
        /// </summary>
        private string BuildFieldValues(RemoteSiteModel.DocumentRecord item, System.Data.DataRow row, out bool hasErrors)
        {
            var messages = new System.Text.StringBuilder();
            // hasErrors is set before anything can throw, so the out value is defined on every
            // return path, including the one after the outer catch.
            hasErrors = false;

            var processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            RemoteSiteModel.RemoteListField field;
            string value;
            // Holds the mapping that supplied the value, if any. Outside the u.ua() path it stays
            // null, which turns off the default-value retry below.
            Pelvera.DocKIT.Controls.MappingColumns mapping = null;
            string resultValue = string.Empty;
            try
            {
                // Local kind stays in effect for every ApplyFieldValue call in the loop. The
                // finally block sets Utc again, even when an exception escapes.
                _destinationList.SetDateTimeKind(DateTimeKind.Local);

                foreach (DataColumn column in _listCache.awb)
                {
                    field = null;
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        // A column is skipped when it has no field, when the field matches one of
                        // the fixed names checked here, when its field was already filled by an
                        // earlier column, or when jl excludes it. With several columns bound to
                        // one field, only the first one in _listCache.awb is written. When _taskType equals
                        // u.ua(), only columns listed in fm are used.
                        if (field == null || string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || processedFields.Contains(field) || this.jl(item, field) || _taskType == u.ua() && !fm.Contains(column))
                        {
                            continue;
                        }
                        // Recorded before any value is read, so a field counts as handled even if
                        // applying it throws or fails. A later column bound to it is still
                        // skipped.
                        processedFields.Add(field);

                        value = string.Empty;
                        // Reset per column, so a mapping found for an earlier column cannot
                        // trigger a default-value retry for this one.
                        mapping = null;
                        if (_taskType == u.ua())
                        {
                            // A direct read happens only when the imported table has a column of
                            // this name and MappingOption casts to 0. The cell is then taken
                            // untrimmed. Any other option, or a missing column, goes through the
                            // mapping list.
                            if (this.ImportedMetadataTable.Columns.Contains(column.ColumnName) && (int)_taskSettings.Lookup.MappingOption == 0)
                            {
                                value = row[column.ColumnName].ToString();
                            }
                            else
                            {
                                // The first mapping whose type equals u.abp() and whose
                                // Destination matches the column name, ignoring case, is used. It
                                // is kept in mapping even when its Source column is absent, so the
                                // default-value retry can still run for it.
                                foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in dv.ColumnMapping.Columns)
                                {
                                    if (string.Equals(columnMapping.type, u.abp(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(columnMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mapping = columnMapping;
                                        if (this.ImportedMetadataTable.Columns.Contains(columnMapping.Source))
                                        {
                                            // Cells read through a mapping are trimmed, unlike the
                                            // direct read above.
                                            value = row[columnMapping.Source].ToString().Trim();
                                            break;
                                        }
                                        else
                                        {
                                            value = "";
                                            break;
                                        }
                                    }
                                }
                                // Fallback for an empty result, whether no mapping matched, its
                                // Source column was missing or the cell was blank. In that case
                                // the cell under the column's own name is used when the imported
                                // table has it. Contains checks the untrimmed name, while the read
                                // uses the trimmed one.
                                if (string.IsNullOrEmpty(value) && this.ImportedMetadataTable.Columns.Contains(column.ColumnName))
                                {
                                    value = row[column.ColumnName.Trim()].ToString();
                                }
                            }
                        }
                        else
                        {
                            // Outside the u.ua() task type, the cell under the column's own name
                            // is read untrimmed and mapping stays null. Only the user and domain
                            // steps can then follow a failure.
                            value = row[column.ColumnName].ToString();
                        }
                        resultValue = string.Empty;
                        string error = string.Empty;
                        // A non-empty error from ApplyFieldValue drives each fallback below. Each
                        // step runs only while the step before it left an error.
                        error = this.ApplyFieldValue(item, field, value, out resultValue);
                        // The Destination check repeats the match made when mapping was chosen. If
                        // DefaultValue equals u.aiv(), value is left as is and the same value is
                        // applied a second time. Otherwise the trimmed default replaces value and
                        // is tried.
                        if (!string.IsNullOrEmpty(error) && mapping != null && string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (!string.Equals(mapping.DefaultValue, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                value = mapping.DefaultValue.Trim();
                            }
                            error = this.ApplyFieldValue(item, field, value, out resultValue);
                        }
                        if (!string.IsNullOrEmpty(error))
                        {
                            // The user template is loaded again for every column that still has an
                            // error, and it replaces this.dx. A null result skips the user step
                            // and leaves the error for the domain step.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.UserTemplateName, true, false);
                            if (this.dx != null)
                            {
                                var users = this.dx.PermissionsMapping.UsersList;
                                string mappedUser = string.Empty;
                                foreach (Pelvera.DocKIT.Controls.MappingUsers user in users)
                                {
                                    // The user list is matched against the current value without
                                    // regard to case. The first match wins. With no match,
                                    // nothing is applied below.
                                    if (string.Equals(user.Source, value, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser = user.Destination;
                                        break;
                                    }
                                }
                                if (!string.IsNullOrEmpty(mappedUser))
                                {
                                    error = this.ApplyFieldValue(item, field, mappedUser, out resultValue);
                                }
                            }
                        }

                        if (!string.IsNullOrEmpty(error))
                        {
                            // Runs when the user step was skipped, found no matching user, or its
                            // apply failed. value here is still the row value or the default, not
                            // a mapped user.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);
                            if (this.dx != null)
                            {
                                var domains = this.dx.PermissionsMapping.DomainsList;
                                string mappedAccount = string.Empty;
                                var accountHelper = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                // The helper splits value into a domain part and an account part.
                                // The domain part is compared, trimmed, with each comma-separated
                                // Source entry, also trimmed.
                                string domainName = accountHelper.GetDomainName(value);
                                string accountName = accountHelper.umsqI(value);
                                // The break leaves only the inner loop over Source entries, so the
                                // outer loop goes on and a later matching entry overwrites
                                // mappedAccount. With entries A (Source "x, y") and B (Source "y")
                                // and domain y, B's Destination is used.
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domain in domains)
                                {
                                    string[] sourceDomains = domain.Source.Split(',');
                                    foreach (string sourceDomain in sourceDomains)
                                    {
                                        if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // A Destination containing u.xg() is placed after the
                                            // account name, joined by u.axt(). Otherwise the
                                            // Destination comes first, joined by u.va().
                                            if (domain.Destination.Contains(u.xg()))
                                            {
                                                mappedAccount = accountName + u.axt() + domain.Destination;
                                                break;
                                            }
                                            else
                                            {
                                                mappedAccount = domain.Destination + u.va() + accountName;
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Applied even when no domain matched; an empty mappedAccount is
                                // then passed to ApplyFieldValue and its error is kept.
                                // CheckRequiredValue afterwards receives value, not the mapped
                                // account.
                                error = this.ApplyFieldValue(item, field, mappedAccount, out resultValue);
                            }
                        }
                        // CheckRequiredValue gets the last value tried, its converted result and the final
                        // error. It appends to messages and may set hasErrors.
                        this.CheckRequiredValue(field, value, resultValue, error, messages, ref hasErrors);
                    }
                    catch (System.Exception ex)
                    {
                        // Only the exception message is logged. The column adds nothing to the
                        // returned text.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
                    }
                }
                if (messages.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return messages.ToString();
                }

            }
            catch (System.Exception ex)
            {
                // Reached only when code outside the per-column try throws, such as
                // SetDateTimeKind or the enumeration of _listCache.awb. The method then returns an
                // empty string, just as if no message had been gathered.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            // Reached only after the outer catch, since the try block returns on every other path.
            return string.Empty;
        }

        /// <summary>
        /// Writes each field from the Source text of the column mapping itself, not from a cell of
        /// row. There is no default, user or domain fallback, so the first ApplyFieldValue result
        /// goes straight to CheckRequiredValue. The return value and hasErrors follow the same
        /// rules as BuildFieldValues.
        /// </summary>
        private string BuildFieldValuesFromMappingSource(RemoteSiteModel.DocumentRecord item, System.Data.DataRow row, out bool hasErrors)
        {
            var messages = new System.Text.StringBuilder();
            hasErrors = false;
            var processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            RemoteSiteModel.RemoteListField field;
            string value, sourceValue, resultValue, error;
            try
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Local);

                foreach (DataColumn column in _listCache.awb)
                {
                    field = null;
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        // Same skip rules as the other builders, except that with _taskType equal to
                        // u.ua() the column name must be listed in fn.
                        if (field == null || string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || processedFields.Contains(field) || this.jl(item, field) || _taskType == u.ua() && !fn.Contains(column.ColumnName))
                        {
                            continue;
                        }
                        processedFields.Add(field);

                        value = string.Empty;

                        sourceValue = string.Empty;
                        // Every mapping whose Destination matches is visited with no break, so the
                        // last match wins. With no match, value stays empty and an empty string is
                        // applied.
                        foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in dv.ColumnMapping.Columns)
                        {
                            if (string.Equals(columnMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                sourceValue = columnMapping.Source.Trim();
                                value = sourceValue;
                            }
                        }

                        resultValue = string.Empty;
                        error = string.Empty;
                        error = this.ApplyFieldValue(item, field, value, out resultValue);
                        this.CheckRequiredValue(field, value, resultValue, error, messages, ref hasErrors);
                    }
                    catch (System.Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
                    }
                }
                if (messages.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return messages.ToString();
                }

            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;
        }

        /// <summary>
        /// Like BuildFieldValues, except that a column is handled only when its name is in HCi25,
        /// whatever _taskType is. Its value comes from ku rather than a direct cell read. The
        /// default, user and domain fallbacks follow, but the domain step matches whole Source
        /// strings.
        /// </summary>
        private string BuildModifiedFieldValues(RemoteSiteModel.DocumentRecord item, System.Data.DataRow row, out bool hasErrors)
        {
            var messages = new System.Text.StringBuilder();
            hasErrors = false;
            var processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            RemoteSiteModel.RemoteListField field;
            Pelvera.DocKIT.Controls.MappingColumns mapping;
            string value, resultValue, error = string.Empty;
            try
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Local);

                foreach (DataColumn column in _listCache.awb)
                {
                    field = null;
                    // Reset per column. It stays null when no mapping targets the column, which
                    // also leaves value empty and skips the default-value retry.
                    mapping = null;
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        if (field == null || string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || processedFields.Contains(field) || this.jl(item, field) || !HCi25.Contains(column.ColumnName))
                        {
                            continue;
                        }
                        processedFields.Add(field);
                        value = string.Empty;
                        // There is no type filter here, unlike the u.ua() path of
                        // BuildFieldValues. The first mapping whose Destination matches the column
                        // name is used, and ku is called with the column name, not the mapping's
                        // Source.
                        foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in dv.ColumnMapping.Columns)
                        {
                            if (string.Equals(columnMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                mapping = columnMapping;
                                // ku reports a problem through this._FunctionerrorMessage. A non-empty message is
                                // added to messages, and the value it returned is still applied.
                                value = this.ku(column.ColumnName, row, false, out this._FunctionerrorMessage);
                                // Both paths break, so only the first matching mapping is ever
                                // passed to ku.
                                if (string.IsNullOrEmpty(this._FunctionerrorMessage))
                                {
                                    break;
                                }
                                // The message is built from u.ait(), the mapping Destination,
                                // u.aiu() and the ku message. It goes into messages ahead of
                                // whatever CheckRequiredValue adds for this column.
                                messages.Append(u.ait() + columnMapping.Destination + u.aiu() + this._FunctionerrorMessage);
                                break;
                            }
                        }
                        resultValue = string.Empty;
                        error = string.Empty;
                        error = this.ApplyFieldValue(item, field, value, out resultValue);
                        // The same default-value retry as in BuildFieldValues, using the mapping
                        // chosen for ku. If DefaultValue equals u.aiv(), the ku result is applied
                        // again.
                        if (!string.IsNullOrEmpty(error) && mapping != null && string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (!string.Equals(mapping.DefaultValue, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                value = mapping.DefaultValue.Trim();
                            }
                            error = this.ApplyFieldValue(item, field, value, out resultValue);
                        }
                        if (!string.IsNullOrEmpty(error))
                        {
                            // The same user step as in BuildFieldValues. It is matched against the
                            // ku result or the default, whichever value holds now.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.UserTemplateName, true, false);
                            if (this.dx != null)
                            {
                                var users = this.dx.PermissionsMapping.UsersList;
                                string mappedUser = string.Empty;
                                foreach (Pelvera.DocKIT.Controls.MappingUsers user in users)
                                {
                                    if (string.Equals(user.Source, value, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser = user.Destination;
                                        break;
                                    }
                                }
                                if (!string.IsNullOrEmpty(mappedUser))
                                {
                                    error = this.ApplyFieldValue(item, field, mappedUser, out resultValue);
                                }
                            }
                        }

                        if (!string.IsNullOrEmpty(error))
                        {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);
                            if (this.dx != null)
                            {
                                var domains = this.dx.PermissionsMapping.DomainsList;
                                string mappedAccount = string.Empty;
                                var accountHelper = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                string domainName = accountHelper.GetDomainName(value);
                                string accountName = accountHelper.umsqI(value);
                                // Each Source is compared whole, without splitting on commas or
                                // trimming. The break leaves the only loop, so the first matching
                                // entry wins here.
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domain in domains)
                                {
                                    if (string.Equals(domain.Source, domainName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (domain.Destination.Contains(u.xg()))
                                        {
                                            mappedAccount = accountName + u.axt() + domain.Destination;
                                            break;
                                        }
                                        else
                                        {
                                            // The separator here is u.с(), not the u.va() used by
                                            // the other builders.
                                            mappedAccount = domain.Destination + u.с() + accountName;
                                            break;
                                        }
                                    }
                                }
                                // As in BuildFieldValues, an empty mappedAccount is still applied
                                // when nothing matched.
                                error = this.ApplyFieldValue(item, field, mappedAccount, out resultValue);
                            }
                        }
                        this.CheckRequiredValue(field, value, resultValue, error, messages, ref hasErrors);
                    }
                    catch (System.Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
                    }
                }
                if (messages.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return messages.ToString();
                }

            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;
        }

        /// <summary>
        /// Routes item to the ApplyFieldValue overload for its exact runtime type. Types are
        /// compared with Equals on GetType(), so a subclass of any of the three matches no branch
        /// and outputValue stays null. The error text each overload returns is dropped, so callers
        /// see only outputValue. A null item throws on GetType(), and the catch logs it.
        /// </summary>
        private void SetFieldValue(RemoteConnection.__n9d3725be7786878e408922eb item, RemoteSiteModel.RemoteListField field, string value, out string outputValue)
        {
            outputValue = null;
            try
            {
                if (typeof(RemoteSiteModel.DocumentRecord).Equals(item.GetType()))
                {
                    RemoteSiteModel.DocumentRecord typedItem = null;
                    typedItem = item as RemoteSiteModel.DocumentRecord;
                    this.ApplyFieldValue(typedItem, field, value, out outputValue);
                    typedItem = null;
                }
                else if (typeof(RemoteSiteModel.LibraryFolder).Equals(item.GetType()))
                {
                    RemoteSiteModel.LibraryFolder typedItem = null;
                    typedItem = item as RemoteSiteModel.LibraryFolder;
                    this.ApplyFieldValue(typedItem, field, value, out outputValue);
                    typedItem = null;
                }
                else if (typeof(RemoteSiteModel.ExportItem).Equals(item.GetType()))
                {
                    RemoteSiteModel.ExportItem typedItem = null;
                    typedItem = item as RemoteSiteModel.ExportItem;
                    this.ApplyFieldValue(typedItem, field, value, out outputValue);
                    typedItem = null;
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.alh(), ex.Message);
            }
        }
        /// <summary>
        /// Turns value into a staged field value according to the field's type name and returns an
        /// error text that is empty on success. Type names are compared with ==, so case matters.
        /// The u.akw() type and the u.akx()/u.aky() types go whole to uBzz8Z or ie, and this method
        /// stages nothing for them.
        /// </summary>
        private string ApplyFieldValue(RemoteSiteModel.DocumentRecord item, RemoteSiteModel.RemoteListField field, string value, out string outputValue)
        {
            string fieldValue = string.Empty;
            string error = string.Empty;
            outputValue = string.Empty;

            try
            {
                if (field.GetFieldTypeName() == u.akw())
                {
                    error = this.uBzz8Z(item, field, value, out outputValue);
                }
                else if (field.GetFieldTypeName() == u.akx() || field.GetFieldTypeName() == u.aky())
                {
                    error = this.ie(item, field, value, out outputValue);
                }
                else
                {
                    if (field.GetFieldTypeName() == u.akz())
                    {
                        // hz fills outputValue from value. Any error text gets u.alf() appended.
                        // The staged value is u.alb() followed by outputValue, whether or not an
                        // error came back.
                        error = this.hz(value, out outputValue);
                        if (!string.IsNullOrEmpty(error))
                        {
                            error = error + u.alf();
                        }
                        fieldValue = u.alb() + outputValue;
                    }
                    else
                    {
                        // GetCompiledValue fills both outputValue, which is used for reporting, and
                        // fieldValue, which is stored.
                        error = field.GetCompiledValue(value, ref outputValue, ref fieldValue);

                    }
                    // The value is stored under the field's GetInternalName name, so that name must be the
                    // one the item expects.
                    item.StageMetadataValue(field.GetInternalName(), fieldValue);

                }

            }
            catch (System.Exception ex)
            {
                // Turning the exception into the returned error makes the builders treat it like a
                // failed conversion and try their fallbacks.
                error = ex.Message;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.alg(), ex.Message);
            }
            return error;
        }

        /// <summary>
        /// Same flow as the DocumentRecord overload, for a LibraryFolder and reached from
        /// SetFieldValue. The error suffix on the u.akz() path is u.ala() instead of u.alf(), and
        /// failures log u.ale().
        /// </summary>
        private string ApplyFieldValue(RemoteSiteModel.LibraryFolder item, RemoteSiteModel.RemoteListField field, string value, out string outputValue)
        {
            string fieldValue = string.Empty;
            string error = string.Empty;
            outputValue = string.Empty;

            try
            {
                if (field.GetFieldTypeName() == u.akw())
                {
                    error = this.uBzz8Z(item, field, value, out outputValue);

                }
                else if (field.GetFieldTypeName() == u.akx() || field.GetFieldTypeName() == u.aky())
                {
                    error = this.ie(item, field, value, out outputValue);

                }
                else
                {
                    if (field.GetFieldTypeName() == u.akz())
                    {
                        error = this.hz(value, out outputValue);
                        if (!string.IsNullOrEmpty(error))
                        {
                            error = error + u.ala();
                        }
                        fieldValue = u.alb() + outputValue;
                    }
                    else
                    {
                        error = field.GetCompiledValue(value, ref outputValue, ref fieldValue);

                    }
                    item.StageMetadataValue(field.GetInternalName(), fieldValue);
                }


            }
            catch (System.Exception ex)
            {
                error = ex.Message;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.ale(), ex.Message);
            }
            return error;
        }

        /// <summary>
        /// Same flow for an ExportItem, with two differences. The u.akw() path first sets UUlxKZ.
        /// The staged value is outputValue, keyed by the field object, so fieldValue, including the
        /// u.alb() prefix built on the u.akz() path, is not staged.
        /// </summary>
        private string ApplyFieldValue(RemoteSiteModel.ExportItem item, RemoteSiteModel.RemoteListField field, string value, out string outputValue)
        {
            string fieldValue = string.Empty;
            string error = string.Empty;
            outputValue = string.Empty;

            try
            {
                if (field.GetFieldTypeName() == u.akw())
                {
                    // Set on every pass through this branch. BuildFieldValues for ExportItem
                    // clears it before its loop, so within that call a true value means this
                    // branch ran at least once.
                    UUlxKZ = true;
                    error = this.uBzz8Z(item, field, value, out outputValue);

                }
                else if (field.GetFieldTypeName() == u.akx() || field.GetFieldTypeName() == u.aky())
                {
                    error = this.ie(item, field, value, out outputValue);

                }
                else
                {
                    if (field.GetFieldTypeName() == u.akz())
                    {
                        error = this.hz(value, out outputValue);
                        if (!string.IsNullOrEmpty(error))
                        {
                            error = error + u.ala();
                        }
                        fieldValue = u.alb() + outputValue;
                    }
                    else
                    {
                        error = field.GetCompiledValue(value, ref outputValue, ref fieldValue);

                    }

                    item.StageMetadataValue(field, outputValue);

                }


            }
            catch (System.Exception ex)
            {
                error = ex.Message;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.ald(), ex.Message);
            }
            return error;
        }


        /// <summary>
        /// Returns true only for a field whose display name equals
        /// _taskSettings.Metadata.ReferenceColumn, ignoring case; the builders then skip that
        /// field. For that field, CreateNew and OverwriteItem give false, UpdateOrCreate gives
        /// item.ObjectExists(), and any other gc value gives true. With UpdateOrCreate, the
        /// reference field is therefore written only when ObjectExists() returns false. A null
        /// field, any other field, or a logged exception gives false.
        /// </summary>
        private bool jl(RemoteSiteModel.ExportItem item, RemoteSiteModel.RemoteListField field)
        {
            try
            {
                if (field != null)
                {
                    if (string.Compare(_taskSettings.Metadata.ReferenceColumn, field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                    {
                        switch (gc)
                        {
                            case TaskRunnerCore.ItemActionOptions.CreateNew:
                                return false;

                            case TaskRunnerCore.ItemActionOptions.UpdateOrCreate:
                                return item.ObjectExists();

                            case TaskRunnerCore.ItemActionOptions.OverwriteItem:
                                return false;
                        }
                        return true;
                    }
                }


            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.aix(), ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Same flow as the BuildFieldValues above, for this item type. useSecondaryColumns selects
        /// _listCache.awc instead of _listCache.awb.
        /// </summary>
        private string BuildFieldValues(RemoteSiteModel.ExportItem item, System.Data.DataRow row, out bool hasErrors, bool useSecondaryColumns)
        {
            var messages = new System.Text.StringBuilder();
            hasErrors = false;

            // Declared outside the loop and not reset per column, unlike the DocumentRecord
            // builder. It is reassigned from FieldsByColumn on each pass.
            RemoteSiteModel.RemoteListField field = null;
            var processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            Pelvera.DocKIT.Controls.MappingColumns mapping = null;
            string error = string.Empty;
            try
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Local);

                // Cleared before any column is handled, so UUlxKZ reflects only the
                // ApplyFieldValue calls made during this build.
                this.UUlxKZ = false;

                System.Collections.Generic.List<DataColumn> columns = null;
                if (useSecondaryColumns)
                {
                    columns = _listCache.awc;
                }
                else
                {
                    columns = _listCache.awb;
                }
                foreach (DataColumn column in columns)
                {
                    mapping = null;
                    try
                    {
                        // An exception here, or later in the column, is logged, and the loop goes
                        // on to the next column. field may then still hold the previous column's
                        // field, but the catch does not use it.
                        field = _listCache.FieldsByColumn[column];
                        if (field == null || string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || processedFields.Contains(field) || this.jl(item, field) || _taskType == u.ua() && !fm.Contains(column))
                        {
                            continue;
                        }
                        processedFields.Add(field);
                        string value = string.Empty;

                        // The value is chosen as in the DocumentRecord builder: first the direct
                        // cell, then the first u.abp() mapping of the column, then the column's
                        // own cell if the value is still empty.
                        if (_taskType == u.ua())
                        {
                            if (this.ImportedMetadataTable.Columns.Contains(column.ColumnName) && (int)_taskSettings.Lookup.MappingOption == 0)
                            {
                                value = row[column.ColumnName].ToString();
                            }
                            else
                            {
                                foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in dv.ColumnMapping.Columns)
                                {
                                    if (string.Equals(columnMapping.type, u.abp(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(columnMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mapping = columnMapping;
                                        if (this.ImportedMetadataTable.Columns.Contains(columnMapping.Source))
                                        {
                                            value = row[columnMapping.Source].ToString().Trim();
                                            break;
                                        }
                                        else
                                        {
                                            value = "";
                                            break;
                                        }
                                    }
                                }
                                if (string.IsNullOrEmpty(value) && this.ImportedMetadataTable.Columns.Contains(column.ColumnName))
                                {
                                    value = row[column.ColumnName.Trim()].ToString();
                                }
                            }
                        }

                        else
                        {
                            value = row[column.ColumnName].ToString();
                        }

                        string resultValue = string.Empty;
                        error = this.ApplyFieldValue(item, field, value, out resultValue);
                        // Unlike the other builders, a mapping whose DefaultValue equals u.aiv()
                        // ends the column here with continue. The user step, the domain step and
                        // CheckRequiredValue are all skipped, so a failed value adds no message
                        // for this column.
                        if (!string.IsNullOrEmpty(error) && mapping != null)
                        {
                            if (string.Equals(mapping.DefaultValue, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                continue;

                            }
                            value = mapping.DefaultValue.Trim();
                            error = this.ApplyFieldValue(item, field, value, out resultValue);
                        }
                        if (!string.IsNullOrEmpty(error))
                        {
                            // The same user step as the DocumentRecord builder, matched against
                            // the row value or the default.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.UserTemplateName, true, false);
                            if (this.dx != null)
                            {
                                var users = this.dx.PermissionsMapping.UsersList;
                                string mappedUser = string.Empty;
                                foreach (Pelvera.DocKIT.Controls.MappingUsers user in users)
                                {
                                    if (string.Equals(user.Source, value, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser = user.Destination;
                                        break;
                                    }
                                }
                                if (!string.IsNullOrEmpty(mappedUser))
                                {
                                    error = this.ApplyFieldValue(item, field, mappedUser, out resultValue);
                                }
                            }
                        }

                        if (!string.IsNullOrEmpty(error))
                        {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);
                            if (this.dx != null)
                            {
                                var domains = this.dx.PermissionsMapping.DomainsList;
                                string mappedAccount = string.Empty;
                                var accountHelper = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                string domainName = accountHelper.GetDomainName(value);
                                string accountName = accountHelper.umsqI(value);
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domain in domains)
                                {
                                    // Source entries are split on commas and trimmed, but
                                    // domainName is compared untrimmed. As in the DocumentRecord
                                    // builder, a later matching entry overwrites an earlier one.
                                    string[] sourceDomains = domain.Source.Split(',');
                                    foreach (string sourceDomain in sourceDomains)
                                    {
                                        if (string.Equals(sourceDomain.Trim(), domainName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (domain.Destination.Contains(u.xg()))
                                            {
                                                mappedAccount = accountName + u.axt() + domain.Destination;
                                                break;
                                            }
                                            else
                                            {
                                                mappedAccount = domain.Destination + u.va() + accountName;
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Applied even when no domain matched, with an empty
                                // mappedAccount.
                                error = this.ApplyFieldValue(item, field, mappedAccount, out resultValue);
                            }
                        }

                        // The value passed on is the row value or the default, never the mapped
                        // user or account that may have been applied.
                        this.CheckRequiredValue(field, value, resultValue, error, messages, ref hasErrors);
                    }
                    catch (System.Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
                    }
                }
                // Text is returned only when CheckRequiredValue or an earlier step added
                // something. The outer catch also ends in an empty string, and the finally block
                // restores Utc in both cases.
                if (messages.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return messages.ToString();
                }

            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;
        }
    }
}
