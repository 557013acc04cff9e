/*
 * Builds the field values and date metadata for one item in a list-update export.
 * BuildMappedValues and jm walk the cached destination columns in _listCache and drop columns
 * whose field is filtered out. They take each remaining column's value through the ColumnMapping
 * of dv, resolve it with jn, and pass the outcome to CheckRequiredValue, returning the collected
 * messages as one string. jo and lV7Qv rewrite values to the spelling of the allowed values cached
 * per field in _listCache.awe. jp fills the created and modified date fields from the task
 * settings, records problems in MetadataValidationMessage through kp, and sets ubryP.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.DocKIT.Controls;

namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// The value for each column is the trimmed Source text of its mapping, not a value read
        /// from row, which this method never reads. The result is every message CheckRequiredValue
        /// appended, or an empty string when there are none or when an exception escapes the column
        /// loop. hasError starts false, and only CheckRequiredValue can change it.
        /// </summary>
        private string BuildMappedValues(RemoteSiteModel.ExportItem target, DataRow row, out bool hasError, bool useAlternateColumns)
        {
            // hasError is an out parameter, so it is assigned here before anything can throw. That
            // way even the outer catch path returns with it set to false.
            StringBuilder messages = new StringBuilder(); hasError = false;
            
            RemoteSiteModel.RemoteListField field = null;
            // Two columns can resolve to the same field through FieldsByColumn. This list makes
            // the second such column be skipped, so one field is never checked twice in a call.
            List<RemoteSiteModel.RemoteListField> processedFields = new List<RemoteSiteModel.RemoteListField>();
            
            try
            {
                // Local kind is set before any value is resolved. The finally block puts it back
                // to Utc on every exit, including the early return of messages and the outer
                // catch, so code running after this method sees Utc again.
                _destinationList.SetDateTimeKind(DateTimeKind.Local);
                UUlxKZ = false;
                
                List<DataColumn> columns = null;
                // The flag picks one of two cached column lists, awc or awb. The cached list
                // object itself is iterated, not a copy.
                if(useAlternateColumns)
                {
                    columns = _listCache.awc;
                }
                else
                {
                    columns = _listCache.awb;
                }
                
                foreach(DataColumn column in columns)
                {
                    try
                    {
                        // Any exception from this lookup or from the steps below goes to the
                        // per-column catch. That catch logs it and moves on to the next column.
                        field = _listCache.FieldsByColumn[column];
                        
                        // A column is skipped when it has no field or when the field's display
                        // name equals either of two fixed names. It is also skipped when the
                        // internal name equals any of nine fixed names, all compared without case
                        // under the invariant culture. Already-handled fields, fields for which jl
                        // returns true, and columns missing from fn when the task type is u.ua()
                        // are skipped too. The null test comes first, so no name comparison ever
                        // runs on a null field.
                        if(field == null ||
                            string.Compare(u.vp(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(u.vo(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.ahd(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.Ϊ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.έ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.ΰ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.xn(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.τ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.ais(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.agg(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.μ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            processedFields.Contains(field) || 
                            jl(target, field) ||
                            (_taskType == u.ua() && !fn.Contains(column.ColumnName))) continue;
                        
                        // A field is recorded only after every filter passes. A field rejected by
                        // jl or by the fn test is therefore not marked, and a later column for the
                        // same field is still tested.
                        processedFields.Add(field);
                        
                        string mappedValue = String.Empty;
                        string sourceValue = String.Empty;
                        // The loop has no break, so when several mappings name this destination
                        // (compared without case), the last one wins. When none matches,
                        // mappedValue stays empty and jn runs on an empty string.
                        foreach(MappingColumns mapping in dv.ColumnMapping.Columns)
                        {
                            if(string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                               sourceValue = mapping.Source.Trim();
                               mappedValue = sourceValue;
                            }
                        }
                        string resolvedValue = string.Empty;
                        string errorMessage = string.Empty;
                        // jn hands back error text, empty when the value resolved (the checks in
                        // jm treat an empty result as success), and passes the resolved value out.
                        errorMessage = jn(target, field, mappedValue, out resolvedValue);
                        
                        // The result of jn, whether a value or an error, goes to CheckRequiredValue, which
                        // appends to messages and may set hasError.
                        CheckRequiredValue(field, mappedValue, resolvedValue, errorMessage, messages, ref hasError);
                    }
                    catch(Exception columnException)
                    {
                        // One bad column is logged by message alone and does not stop the others.
                        // Messages already gathered for earlier columns are kept.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), columnException.Message);
                    }
                }
                
                if(messages.Length == 0) return string.Empty;
                else return messages.ToString();
            }
            catch(Exception ex)
            {
                // An exception outside the per-column try is logged, and control falls through to
                // return an empty string. Any messages already collected are dropped from the
                // result, while hasError keeps whatever value it had reached.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), ex.Message);
            }
            finally
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;
        }
        
        /// <summary>
        /// Like BuildMappedValues, but the value comes from the row through ku. When jn cannot resolve it, the
        /// value is retried first through the user mapping template and then through the domain
        /// mapping template. Only columns named in HCi25 are processed.
        /// </summary>
        private string jm(RemoteSiteModel.ExportItem target, DataRow row, out bool hasError, bool useAlternateColumns)
        {
            StringBuilder messages = new StringBuilder(); hasError = false;
            
            RemoteSiteModel.RemoteListField field = null;
            List<RemoteSiteModel.RemoteListField> processedFields = new List<RemoteSiteModel.RemoteListField>();
            
            try
            {
                _destinationList.SetDateTimeKind(DateTimeKind.Local);
                UUlxKZ = false;
                
                List<DataColumn> columns = new List<DataColumn>();
                if(useAlternateColumns)
                {
                    columns = _listCache.awc;
                }
                else
                {
                    columns = _listCache.awb;
                }
                
                foreach(DataColumn column in columns)
                {
                    try
                    {
                        field = _listCache.FieldsByColumn[column];
                        
                        // The filter chain matches BuildMappedValues except for its last test,
                        // which here does not depend on _taskType.
                        if(field == null ||
                            string.Compare(u.vp(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(u.vo(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.ahd(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.Ϊ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.έ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.ΰ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.xn(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.τ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.ais(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.agg(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 || 
                            string.Compare(u.μ(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0 ||
                            processedFields.Contains(field) || 
                            jl(target, field) ||
                            (!HCi25.Contains(column.ColumnName))) continue;
                        
                        processedFields.Add(field);
                        
                        string mappedValue = string.Empty;
                        foreach(MappingColumns mapping in dv.ColumnMapping.Columns)
                        {
                            // Destination and column name are compared without case under the
                            // invariant culture, the same as in BuildMappedValues.
                            if(string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                row[mapping.Source].ToString().Trim();
                                // ku reports its own problem through _FunctionerrorMessage. That problem is added
                                // to the messages under the destination column name, but the value
                                // it returned is still used.
                                mappedValue = ku(column.ColumnName, row, false, out _FunctionerrorMessage);
                                // Only the first mapping for this destination is used here, unlike
                                // the loop in BuildMappedValues.
                                if(string.IsNullOrEmpty(_FunctionerrorMessage)) break;
                                // The problem text is framed by two fixed strings around the
                                // destination name. This path never touches hasError, so a ku
                                // problem on its own shows up only in the returned text.
                                messages.Append(u.ait() + mapping.Destination + u.aiu() + _FunctionerrorMessage);
                                break;
                            }
                        }
                        string resolvedValue = String.Empty;
                        string errorMessage = String.Empty;
                        
                        // This first call resolves the value produced by ku. Both fallbacks below
                        // run only while errorMessage is still non-empty.
                        errorMessage = jn(target, field, mappedValue, out resolvedValue);
                        
                        // First fallback. The value is looked up as a source user in the user
                        // template, and the first match is taken without regard to case. If no
                        // user matches, jn is not called again and the earlier error stands.
                        if(! String.IsNullOrEmpty(errorMessage))
                        {
                            // dx is a class field, so each fallback overwrites it. After the call
                            // it holds the template loaded last. The user template is loaded with
                            // the flags true, false and the domain template below with false,
                            // true.
                            dx = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.UserTemplateName, true, false);
                            
                            if(dx != null)
                            {
                                List<MappingUsers> usersList = dx.PermissionsMapping.UsersList;
                                string mappedUser = string.Empty;
                                foreach(MappingUsers user in usersList)
                                {
                                    // Users are matched against the original ku value, compared
                                    // without case under the invariant culture.
                                    if(string.Equals(user.Source, mappedValue, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser = user.Destination;
                                        break;
                                    }
                                }
                                if(!String.IsNullOrEmpty(mappedUser))
                                {
                                    // A successful retry clears errorMessage, which skips the
                                    // domain fallback. Both errorMessage and resolvedValue are
                                    // replaced by this call's results.
                                    errorMessage = jn(target, field, mappedUser, out resolvedValue);
                                }
                            }
                        }
                        
                        // The domain fallback runs when the user template failed to load, when no
                        // user matched, or when jn still failed on the mapped user.
                        if(! String.IsNullOrEmpty(errorMessage))
                        {
                            dx = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);
                            
                            if(dx != null)
                            {
                                List<MappingDomains> domainsList = dx.PermissionsMapping.DomainsList;
                                string mappedAccount = string.Empty;
                                __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                // Domain and logon name are both taken from the original ku value,
                                // never from a user-mapped value. The domain part is what is
                                // compared against each domain's Source.
                                string domainName = accountParser.GetDomainName(mappedValue);
                                string logonName = accountParser.umsqI(mappedValue);
                                
                                foreach(MappingDomains domain in domainsList)
                                {
                                    if(string.Equals(domain.Source, domainName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // Where a mapped domain's destination contains the marker
                                        // u.xg(), the account is built logon name first. Otherwise
                                        // the destination comes first. Example: with destination D
                                        // and logon name L, the first form gives L + u.axt() + D
                                        // and the second gives D + u.с() + L. The first matching
                                        // domain wins.
                                        if(domain.Destination.Contains(u.xg()))
                                        {
                                            mappedAccount = logonName + u.axt() + domain.Destination;
                                            break;
                                        }
                                        else
                                        {
                                            mappedAccount = domain.Destination + u.с() + logonName;
                                            break;
                                        }
                                    }
                                }
                                // With no matching domain, mappedAccount is empty and jn runs on
                                // an empty string. Only this last error is passed on to CheckRequiredValue.
                                errorMessage = jn(target, field, mappedAccount, out resolvedValue);
                            }
                        }
                        
                        // CheckRequiredValue always receives the ku value as mappedValue, next to
                        // the resolved value and error from whichever jn call ran last. Its
                        // messages therefore refer to the value before any user or domain mapping.
                        CheckRequiredValue(field, mappedValue, resolvedValue, errorMessage, messages, ref hasError);
                    }
                    catch(Exception columnException)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.akv(), columnException.Message);
                    }
                }
                
                if(messages.Length == 0) return string.Empty;
                else return messages.ToString();
            }
            catch(Exception ex)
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
        /// Rewrites a multi-value text to the allowed spellings cached for the field in awe.
        /// Without an awe entry for the field, result is value unchanged. Each non-blank trimmed
        /// part is replaced by the cached spelling of a match found without case, and kept as
        /// trimmed otherwise. The output starts with a separator and has one after every part.
        /// </summary>
        private void jo(RemoteSiteModel.RemoteListField field, string value, out string result)
        {
            StringBuilder builder = new StringBuilder();
            bool isMatched = false;
            
            try
            {
                result = value;
                
                if(_listCache.awe.ContainsKey(field))
                {
                    StringCollection allowedValues = _listCache.awe[field];
                    
                    // A value wrapped at both ends in u.ajs() is decoded by disuv and rejoined
                    // with u.ajs(). Any other value is split on ';' and rejoined with u.akt().
                    // Example: "a; B ;" with allowed values "A" and "b" yields u.akt() + "A" +
                    // u.akt() + "b" + u.akt(), and the empty last part is dropped.
                    string separator = (value.StartsWith(u.ajs()) && value.EndsWith(u.ajs())) ? u.ajs() : u.akt();
                    
                    string[] parts = null;
                    if(value.StartsWith(u.ajs()) && value.EndsWith(u.ajs()))
                    {
                        parts = TextUtilities.FieldNameEncoder.disuv(value);
                    }
                    else
                    {
                        parts = value.Split(new char[] { ';' });
                    }
                    
                    builder.Append(separator);
                    
                    foreach(string part in parts)
                    {
                        if(!string.IsNullOrEmpty(part.Trim()))
                        {
                            isMatched = false;
                            // StringCollection.Contains compares exactly. On an exact hit the
                            // search is skipped and isMatched stays false, so the trimmed part
                            // itself is appended, which is the same text as the allowed entry.
                            if(!allowedValues.Contains(part.Trim()))
                            {
                                foreach(string allowedValue in allowedValues)
                                {
                                    if(string.Compare(allowedValue.Trim(), part.Trim(), true, CultureInfo.InvariantCulture) == 0)
                                    {
                                        isMatched = true;
                                        builder.Append(allowedValue.Trim() + separator);
                                        break;
                                    }
                                }
                            }
                            
                            // Parts with no match, exact or otherwise, are kept in trimmed form
                            // rather than dropped, so unknown values pass through to later checks.
                            if(!isMatched)
                            {
                                builder.Append(part.Trim() + separator);
                            }
                        }
                    }
                    
                    // The builder always holds the leading separator. With a one-character
                    // separator, a value whose parts are all blank leaves length 1, and result
                    // keeps the original value.
                    if(builder.Length > 1)
                    {
                        result = builder.ToString();
                    }
                }
            }
            catch(Exception ex)
            {
                // result is assigned in both the try and catch paths, so the out parameter always
                // holds the untouched value on failure. A null value can reach here only when the
                // field has an awe entry, because StartsWith is the first call that dereferences
                // it.
                isMatched = false;
                result = value;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aku(), ex.Message);
            }
        }
        
        /// <summary>
        /// Single-value counterpart of jo with no splitting and no separators. Example: allowed
        /// value "Open" and input " open " give "Open". An input with no match comes back trimmed.
        /// </summary>
        private void lV7Qv(RemoteSiteModel.RemoteListField field, string value, out string result)
        {
            bool isMatched = false;
            
            try
            {
                result = value.Trim();
                
                if(_listCache.awe.ContainsKey(field))
                {
                    StringCollection allowedValues = _listCache.awe[field];
                    
                    // An empty value skips the lookup, and result stays the trimmed empty string
                    // set above.
                    if(! string.IsNullOrEmpty(value))
                    {
                        isMatched = false;
                        if(!allowedValues.Contains(value.Trim()))
                        {
                            foreach(string allowedValue in allowedValues)
                            {
                                if(string.Compare(allowedValue.Trim(), value.Trim(), true, CultureInfo.InvariantCulture) == 0)
                                {
                                    isMatched = true;
                                    result = allowedValue.Trim();
                                    break;
                                }
                            }
                        }
                        // This also covers an exact hit, where the search loop never ran and the
                        // trimmed value already equals the allowed entry.
                        if(!isMatched)
                        {
                            result = value.Trim();
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                isMatched = false;
                result = value.Trim();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.aks(), ex.Message);
            }
        }
        
        /// <summary>
        /// Works out the file created date (createdDate) and modified date (ei) from the configured
        /// options. Problems go into MetadataValidationMessage through kp, and ubryP is set when any error text has
        /// built up.
        /// </summary>
        private void jp(RemoteSiteModel.DocumentRecord sourceFile)
        {
            // Date work happens only when this check returns exactly "". Any other text goes to
            // the else branch, where it is added to MetadataValidationMessage and no date field is
            // set.
            string validationError = "";
            validationError = CheckServiceStatusForSystemDate(true);
            bool alternateDateApplied = false;
            if(validationError == "")
            {
                if(_taskSettings.Metadata.ImportFileCreatedDate)
                {
                    string createdDateValue = "";
                    string createdDateError = "";
                    switch(_taskSettings.Metadata.FileCreatedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            
                            // None clears the created date to MinValue without recording any
                            // error.
                            createdDate = DateTime.MinValue;
                            break;
                            
                        case SystemDateUpdateOptions.Custom:
                            
                            createdDate = DateTime.MinValue;
                            try
                            {
                                // The setting is parsed with the current culture, so the same text
                                // can give different dates under different regional settings. On
                                // failure the error quotes the setting text and createdDate stays
                                // MinValue.
                                createdDate = DateTime.Parse(_taskSettings.Metadata.FileCreatedDate, CultureInfo.CurrentCulture);
                            }
                            catch(Exception ex)
                            {
                                createdDateError = u.akk() + ex.Message + u.akl() + _taskSettings.Metadata.FileCreatedDate + u.aaf();
                                createdDate = DateTime.MinValue;
                            }
                            break;
                            
                        case SystemDateUpdateOptions.DataTableColumn:
                            
                            createdDate = DateTime.MinValue;
                            
                            // When fe is null, the created date stays MinValue and no error is
                            // recorded.
                            if(fe != null)
                            {
                                // Here FileCreatedDate names a column rather than holding a date.
                                // The column is looked for in ImportedMetadataTable but read from
                                // fe. A missing column substitutes the current time as text and
                                // records an error, yet parsing still runs on that text.
                                if(ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FileCreatedDate))
                                {
                                    createdDateValue = fe[_taskSettings.Metadata.FileCreatedDate].ToString();
                                }
                                else
                                {
                                    createdDateValue = DateTime.Now.ToString();
                                    createdDateError = u.aaq() + _taskSettings.Metadata.FileCreatedDate + u.aar();
                                }
                                
                                // The format joins DateFormat and TimeFormat with u.vz(). Only
                                // when the trimmed result is empty is a current-culture parse used
                                // instead of an exact parse.
                                string dateTimeFormat = _taskSettings.Lookup.DateFormat + u.vz() + _taskSettings.Lookup.TimeFormat;
                                
                                try
                                {
                                    if(dateTimeFormat.Trim() == "")
                                    {
                                        createdDate = DateTime.Parse(createdDateValue, CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        // The exact parse uses the invariant culture against the
                                        // configured pattern. Text produced by
                                        // DateTime.Now.ToString() for a missing column may not fit
                                        // that pattern, and then it lands in the catch.
                                        createdDate = DateTime.ParseExact(createdDateValue, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                    }
                                }
                                catch(Exception ex)
                                {
                                    createdDateError = u.zh() + _taskSettings.Metadata.FileCreatedDate + u.akm() + ex.Message + u.vz() + TextUtilities.FilterQuoter.Quotes(createdDateValue);
                                    createdDate = DateTime.MinValue;
                                    
                                    // Only a parse failure in this branch goes straight into
                                    // MetadataValidationMessage and ubryP. Errors from the other branches are handled
                                    // only by the alternate-date fallback.
                                    MetadataValidationMessage = kp(MetadataValidationMessage, createdDateError);
                                    ubryP = ubryP || (MetadataValidationMessage != string.Empty);
                                }
                            }
                            break;
                            
                        case SystemDateUpdateOptions.CurrentDateAndTime:
                            // createdDateSource is never filled, so an error on this path shows
                            // nothing between u.akl() and u.aaf().
                            string createdDateSource = "";
                            try
                            {
                                // For this option the created date is read from the source file
                                // into createdDateUtc, not into createdDate.
                                createdDateUtc = sourceFile.GetTimeCreated();
                            }
                            catch(Exception ex)
                            {
                                createdDateError = u.akk() + ex.Message + u.akl() + createdDateSource + u.aaf();
                                createdDateUtc = DateTime.MinValue;
                            }
                            break;
                            
                        default:
                            
                            // An unknown option records only an error, and createdDate keeps the
                            // value it already had.
                            createdDateError = u.ajw() + _taskSettings.Metadata.FileCreatedDateOptions.ToString() + u.akn();
                            break;
                    }
                    
                    // The alternate-date fallback needs error text, a non-null dv and the task
                    // type u.ua(). createdDateError is local, and apart from the parse failure
                    // above it is never handed to kp in this method.
                    if(!string.IsNullOrEmpty(createdDateError) && dv != null && _taskType == u.ua())
                    {
                        // An alternate equal to the fixed value u.aiv() is not parsed. A fixed
                        // text is appended to the error instead.
                        if(!string.Equals(dv.MetadataSettings.AlternateFileCreatedDate, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // The alternate is parsed with the current culture. If the parse
                                // fails, createdDate keeps whatever value it held before.
                                createdDate = DateTime.Parse(dv.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                            }
                            catch(Exception ex)
                            {
                                createdDateError = u.akk() + ex.Message + u.akl() + dv.MetadataSettings.AlternateFileCreatedDate + u.aaf();
                            }
                            
                            if(string.IsNullOrEmpty(createdDateError))
                            {
                                createdDateError = createdDateError + u.ajj() + dv.MetadataSettings.AlternateFileCreatedDate + u.ajk();
                                alternateDateApplied = true;
                            }
                        }
                        else
                        {
                            createdDateError += u.ajl();
                        }
                    }
                }
                
                // Mirrors the created-date block, but writes ei, or ej for the current-date
                // option, and its error texts end with u.akq() instead of u.akn() where they
                // differ.
                if(_taskSettings.Metadata.ImportFileModifiedDate)
                {
                    string modifiedDateValue = "";
                    string modifiedDateError = "";
                    switch(_taskSettings.Metadata.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            ei = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.Custom:
                            ei = DateTime.MinValue;
                            try
                            {
                                ei = DateTime.Parse(_taskSettings.Metadata.FileModifiedDate, CultureInfo.CurrentCulture);
                            }
                            catch(Exception ex)
                            {
                                modifiedDateError = u.akk() + ex.Message + u.akl() + _taskSettings.Metadata.FileModifiedDate + u.aaf();
                                ei = DateTime.MinValue;
                            }
                            break;
                            
                        case SystemDateUpdateOptions.DataTableColumn:
                            // When fe is null, ei stays MinValue and no error is recorded, as with
                            // the created date.
                            ei = DateTime.MinValue;
                            if(fe != null)
                            {
                                if(ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FileModifiedDate))
                                {
                                    modifiedDateValue = fe[_taskSettings.Metadata.FileModifiedDate].ToString();
                                }
                                else
                                {
                                    modifiedDateValue = DateTime.Now.ToString();
                                    modifiedDateError = u.aaq() + _taskSettings.Metadata.FileModifiedDate + u.aar();
                                }
                                
                                string modifiedDateFormat = _taskSettings.Lookup.DateFormat + u.vz() + _taskSettings.Lookup.TimeFormat;
                                
                                try
                                {
                                    if(modifiedDateFormat.Trim() == "")
                                    {
                                        ei = DateTime.Parse(modifiedDateValue, CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        ei = DateTime.ParseExact(modifiedDateValue, modifiedDateFormat.Trim(), CultureInfo.InvariantCulture);
                                    }
                                }
                                catch(Exception ex)
                                {
                                    modifiedDateError = u.zh() + _taskSettings.Metadata.FileModifiedDate + u.akm() + ex.Message + u.vz() + TextUtilities.FilterQuoter.Quotes(modifiedDateValue);
                                    ei = DateTime.MinValue;
                                    
                                    MetadataValidationMessage = kp(MetadataValidationMessage, modifiedDateError);
                                    // ubryP is only ever raised here, never cleared, so a flag
                                    // already set earlier keeps its true value.
                                    ubryP = ubryP || (MetadataValidationMessage != string.Empty);
                                }
                            }
                            break;
                            
                        case SystemDateUpdateOptions.CurrentDateAndTime:
                            string modifiedDateSource = "";
                            try
                            {
                                // For this option the source file's modified time goes into ej,
                                // while every other option writes ei.
                                ej = sourceFile.GetTimeModified();
                            }
                            catch(Exception ex)
                            {
                                modifiedDateError = u.akk() + ex.Message + u.akl() + modifiedDateSource + u.aaf();
                                ej = DateTime.MinValue;
                            }
                            break;
                            
                        default:
                            modifiedDateError = u.ajw() + _taskSettings.Metadata.FileModifiedDateOptions.ToString() + u.akq();
                            break;
                    }
                    
                    if(!string.IsNullOrEmpty(modifiedDateError) && dv != null && _taskType == u.ua())
                    {
                        if(!string.Equals(dv.MetadataSettings.AlternateFileModifiedDate, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                ei = DateTime.Parse(dv.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                            }
                            catch(Exception ex)
                            {
                                modifiedDateError = u.akk() + ex.Message + u.akl() + dv.MetadataSettings.AlternateFileModifiedDate + u.aaf();
                            }
                            
                            if(string.IsNullOrEmpty(modifiedDateError))
                            {
                                modifiedDateError = modifiedDateError + u.ajj() + dv.MetadataSettings.AlternateFileModifiedDate + u.ajk();
                                alternateDateApplied = true;
                                return;
                            }
                        }
                        else
                        {
                            modifiedDateError += u.ajl();
                            return;
                        }
                    }
                }
            }
            else
            {
                // Reached only when validation fails. alternateDateApplied is still false at this
                // point, so ubryP is combined with whether MetadataValidationMessage now holds any text.
                MetadataValidationMessage = kp(MetadataValidationMessage, validationError);
                
                if(alternateDateApplied)
                {
                    ubryP = false;
                    return;
                }
                // Because of the OR, a true ubryP from earlier work is kept even when
                // MetadataValidationMessage is empty.
                ubryP = ubryP || (MetadataValidationMessage != string.Empty);
            }
        }
    }
}
