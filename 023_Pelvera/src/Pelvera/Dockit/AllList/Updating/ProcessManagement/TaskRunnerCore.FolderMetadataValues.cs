/*
 * Writes values from a metadata DataRow onto a remote folder's fields and gathers the messages
 * that result. SetMetadataValues, SetSpecificValuesforFolder and SetFunctionValuesforFolder each
 * walk _listCache.FolderMetadataAssociatedFields and skip a fixed set of fields. For each
 * remaining field they work out a value (read from the row, taken literally from the column
 * mapping, or computed by Evaluate), write it through SetMetadataValue, and hand the outcome to
 * PerformMandantoryFieldCheck, which appends text to a shared StringBuilder and raises a ref flag.
 * That check reads _destinationContentType, so SetContentType has to run before the value methods
 * for the content type's field list to count. Most methods here log exceptions through ErrorLog
 * rather than throwing them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;
using RemoteObjectModel;
using RemoteObjectModel.Common;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.AllList.Updating.Web.Model;
using Pelvera.Dockit.AllList.Updating.Web.Resources;
using ClientErrorLog = Pelvera.DMS.ClientErrorLog;
using Pelvera.Dockit.AllList.Common.Export;
using System.Data;
using Pelvera.Windows.Application.Text;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
                /// <summary>
                /// Fills the folder's fields from metadataRow and returns the collected message
                /// text, or an empty string when there is none. mandatoryFieldValueError is true if
                /// any field failed the mandatory check. An exception inside one field's work is
                /// logged and only that field is skipped. An exception outside the loop is logged
                /// and gives an empty return, even if messages had been gathered.
                /// </summary>
                private string SetMetadataValues(RemoteFolder targetFolder, DataRow metadataRow, out bool mandatoryFieldValueError)
                {
                    StringBuilder errorBuilder = new StringBuilder();
                    mandatoryFieldValueError = false;
                    // Holds the remote fields already handled in this call, so a field that
                    // several columns resolve to is written only once, by the first column that
                    // reaches it.
                    List<RemoteField> externalAssociatedFields = new List<RemoteField>();
                    // Declared outside the loop, so it keeps the mapping found for an earlier
                    // column. When its Destination names a different column, the retry further
                    // down repeats the write with the same value.
                    MappingColumns mappedColumn = null;
                    try
                    {
                        // The list stays in DateTimeKind.Unspecified for all the writes below. The
                        // finally block puts it back to Utc on every exit, including the returns
                        // inside this try and any exception.
                        _destinationList.Reset(DateTimeKind.Unspecified);
                        foreach (DataColumn sharePointMetadataColumn in _listCache.FolderMetadataAssociatedFields)
                        {
                            try
                            {
                                RemoteField externalField = null;
                                externalField = _listCache.ExternalSourceAssociatedFields[sharePointMetadataColumn];
                                // A column is skipped when it has no remote field, when the
                                // field's title equals ix(), or when its internal name matches any
                                // of ten fixed values. It is also skipped when the field was
                                // already handled, when HasReferenceFieldToBeSkipped says so, or,
                                // for task type қ(), when the column is not in _metadataColumns. A
                                // skipped column never reaches the mandatory check.
                                if (externalField == null || (string.Compare(ListManagement.i.ix(),externalField.GetTitle(), true, CultureInfo.InvariantCulture) == 0) || (string.Compare(ListManagement.i.hx(),externalField.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) || string.Compare(ListManagement.i.bw(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.bv(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.fc(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.fd(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.λ(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.hz(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.mg(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.ey(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.hr(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || externalAssociatedFields.Contains(externalField) || HasReferenceFieldToBeSkipped(targetFolder, externalField) || (((_taskType == ListManagement.i.қ() ) && (!_metadataColumns.Contains(sharePointMetadataColumn)))))
                                    continue;
                                externalAssociatedFields.Add(externalField);
                                string metadataMappedSource = string.Empty;
                                // Only task type қ() consults the column mapping. Every other task
                                // type reads the row directly by the field title further down.
                                if (_taskType == ListManagement.i.қ())
                                {
                                // With the lookup-separately option, the row is indexed by the
                                // field title with each '.' turned into '#'. A title "Doc.Type" is
                                // read from column "Doc#Type". If no such column exists, the
                                // indexer throws, the inner catch logs it, and the field is
                                // skipped.
                                if ((_metadataTable.Columns.Contains(sharePointMetadataColumn.ColumnName) && _taskSettings.Lookup.MappingOption == TaskMappingOption.LookupFileSeperately))
                                {
                                        metadataMappedSource = metadataRow[externalField.GetTitle().Replace('.', '#')].ToString();
                                }
                                else
                                {
                                    // Takes the first mapping of type њ() whose Destination equals
                                    // this column name, ignoring case, and stops there.
                                    foreach (MappingColumns mappedSourceColumn in _mappingSettings.ColumnMapping.Columns)
                                    {
                                        if (string.Equals(mappedSourceColumn.type, ListManagement.i.њ(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(mappedSourceColumn.Destination, sharePointMetadataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            mappedColumn = mappedSourceColumn;
                                            // The test is on the destination column name, but the
                                            // value is read from the mapping's Source column. For
                                            // example, Source "Cust" with Destination "Customer"
                                            // reads row["Cust"], and only when the table has a
                                            // "Customer" column.
                                            if (_metadataTable.Columns.Contains(sharePointMetadataColumn.ColumnName))
                                            {
                                                metadataMappedSource = metadataRow[mappedSourceColumn.Source].ToString().Trim();
                                                break;
                                            }
                                            else
                                            {
                                                metadataMappedSource = "";
                                                break;
                                            }
                                        }
                                    }
                                    // When no mapping matched, or the mapped value was blank, the
                                    // value falls back to the row's own column of the same name,
                                    // if the table has one. Otherwise it stays empty.
                                    if (string.IsNullOrEmpty(metadataMappedSource))
                                    {
                                        if (_metadataTable.Columns.Contains(sharePointMetadataColumn.ColumnName))
                                        {
                                            metadataMappedSource = metadataRow[sharePointMetadataColumn.ColumnName.Trim()].ToString();
                                        }
                                    }
                                }
                                }
                                else
                                {
                                    metadataMappedSource = metadataRow[externalField.GetTitle().Replace('.', '#')].ToString();
                                }
                                string changedBy = string.Empty;
                                string compiledMetadataName = string.Empty;
                                // A non-empty return from SetMetadataValue causes the retries
                                // below. Whatever string is left after the last attempt goes to
                                // PerformMandantoryFieldCheck, which appends it to the message
                                // text. changedBy is the out value that the mandatory check tests
                                // for emptiness.
                                compiledMetadataName = SetMetadataValue(targetFolder, externalField, metadataMappedSource, out changedBy);
                                if (!string.IsNullOrEmpty(compiledMetadataName))
                                {
                                    // Retry with the mapping's default value, but only when a
                                    // mapping was found for this column.
                                    if (mappedColumn != null)
                                    {
                                        if(string.Equals(mappedColumn.Destination, sharePointMetadataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // When DefaultValue equals і(), the field is dropped
                                            // here. The mandatory check is skipped, so no message
                                            // from this write reaches errorBuilder.
                                            if (string.Equals(mappedColumn.DefaultValue, ListManagement.i.і(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                continue;
                                            }
                                            else
                                            {
                                                metadataMappedSource = mappedColumn.DefaultValue.Trim();
                                            }
                                        }
                                        compiledMetadataName = SetMetadataValue(targetFolder, externalField, metadataMappedSource, out changedBy);
                                    }
                                }
                                if (!string.IsNullOrEmpty(compiledMetadataName))
                                {
                                    // Fields of type dn() or mm() that are still reporting a
                                    // non-empty string get each ';'-separated entry remapped and
                                    // written again as one joined value.
                                    if (externalField.GetFieldType() == ListManagement.i.dn() || externalField.GetFieldType() == ListManagement.i.mm())
                                    {
                                        if(!string.IsNullOrEmpty(metadataMappedSource))
                                        {
                                            string[] metadataSplit= metadataMappedSource.Split(new char[]{';'});
                                            string targetUserName = string.Empty;
                                            string str = string.Empty;
                                            StringBuilder multipleUserValue = new StringBuilder();
                                            string result = ListManagement.i.kp();
                                            foreach (string domain in metadataSplit)
                                            {
                                                // The template named by Lookup.UserTemplateName is
                                                // created again for every entry. The result is also
                                                // stored in the shared _permissionMappingSettings
                                                // field.
                                                _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                                                if (_permissionMappingSettings != null)
                                                {
                                                    if (_permissionMappingSettings.PermissionsMapping.UsersList.Count > 0)
                                                    {
                                                        // targetUserName is reset to the raw entry before
                                                        // each comparison, so it ends as the first user
                                                        // mapping whose trimmed Source equals the trimmed
                                                        // entry, ignoring case, or as the entry itself.
                                                        foreach (MappingUsers mappedUser in _permissionMappingSettings.PermissionsMapping.UsersList)
                                                        {
                                                            targetUserName = domain;
                                                            if (string.Equals(mappedUser.Source.Trim(), domain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                            {
                                                                targetUserName = mappedUser.Destination;
                                                                break;
                                                            }
                                                        }
                                                        // result is declared outside the entry loop. When no
                                                        // user template is loaded, or it lists no users,
                                                        // result keeps its starting value kp(), so the
                                                        // domain step below runs.
                                                        result = _destinationList.GetParentWeb().SetNullUsersfinUserCollection(targetUserName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref str);
                                                    }
                                                }
                                                // If result is kp() or mn(), the name chosen by the
                                                // user mapping is discarded. The entry is then
                                                // rebuilt from its domain part through the template
                                                // named by Lookup.DomainTemplateName.
                                                if(result == ListManagement.i.kp() || result == ListManagement.i.mn())
                                                {
                                                    _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                                                    if (_permissionMappingSettings != null && !string.IsNullOrEmpty(metadataMappedSource))
                                                    {
                                                        List<MappingDomains> domainMapping = _permissionMappingSettings.PermissionsMapping.DomainsList;
                                                        NTFSAttributeReader fileHelper = new NTFSAttributeReader();
                                                        string metadataValueUserDomain = fileHelper.GetUserDomain(domain);
                                                        string metadataValueUserName = fileHelper.GetUserName(domain);
                                                        // Starts from the raw entry, so an entry whose
                                                        // domain matches no mapping is written unchanged.
                                                        targetUserName = domain;
                                                        foreach (MappingDomains mappedDomain in domainMapping)
                                                        {
                                                            // Each domain mapping's Source may list several
                                                            // domains separated by commas, and each is trimmed
                                                            // before the case-insensitive comparison. Source "A,
                                                            // B" matches an entry whose domain part is "b".
                                                            string[] sourceDomains = mappedDomain.Source.Split(new char[] {','});
                                                            foreach (string sourceDomain in sourceDomains)
                                                            {
                                                                if (string.Equals(sourceDomain.Trim(), metadataValueUserDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    // A Destination containing gn() is placed after the
                                                                    // name part, joined by mj(). Any other Destination
                                                                    // is placed before the name part, joined by ee().
                                                                    if (mappedDomain.Destination.Contains(ListManagement.i.gn()))
                                                                    {
                                                                        targetUserName = metadataValueUserName + ListManagement.i.mj() + mappedDomain.Destination;
                                                                        // This break leaves only the inner loop. Later
                                                                        // domain mappings are still compared, and a later
                                                                        // match replaces targetUserName.
                                                                        break;
                                                                    }
                                                                    else
                                                                    {
                                                                        targetUserName = mappedDomain.Destination + ListManagement.i.ee() + metadataValueUserName;
                                                                        break;
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                                // Each entry is appended with mo() after it, in
                                                // input order. An entry stays in the joined value
                                                // even when no mapping changed it.
                                                multipleUserValue.Append(targetUserName + ListManagement.i.mo());
                                            }
                                            // TrimEnd removes every trailing ';' from the joined
                                            // string before the final write. The mandatory check
                                            // below still receives the original unmapped text.
                                            compiledMetadataName = SetMetadataValue(targetFolder, externalField, multipleUserValue.ToString().TrimEnd(new char[] {';'}), out changedBy);
                                        }
                                    }
                                }
                                // errorBuilder and mandatoryFieldValueError carry results across
                                // fields. The flag is only ever set to true, so one failing field
                                // makes it true for the whole call.
                                PerformMandantoryFieldCheck(externalField, metadataMappedSource, changedBy, compiledMetadataName, errorBuilder, ref mandatoryFieldValueError);
                            }
                            catch (Exception ex)
                            {
                                // Only this field's work is abandoned. Its mandatory check does
                                // not run, and the loop moves on to the next column.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.ml(), ex.Message);
                            }
                        }
                        // Returning from inside try still runs the finally block, which restores
                        // the list to Utc.
                        if (errorBuilder.Length == 0)
                        {
                            return string.Empty;
                        }
                        else
                        {
                            return errorBuilder.ToString();
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.ml(), ex.Message);
                    }
                    finally
                    {
                        _destinationList.Reset(DateTimeKind.Utc);
                    }
                    return string.Empty;
                }
        /// <summary>
        /// Writes to each folder field the literal Source text of its column mapping rather than a
        /// value from metadataRow. The row is not read here. Filtering, error collection, the flag
        /// and the Unspecified/Utc switch work as in SetMetadataValues. There is no default-value
        /// or account retry: each field gets one write and one check.
        /// </summary>
        private string SetSpecificValuesforFolder(RemoteFolder targetFolder, DataRow metadataRow, out bool mandatoryFieldValueError) 
        {
            System.Text.StringBuilder errorBuilder = new System.Text.StringBuilder();
            mandatoryFieldValueError = false;
            List<RemoteField> externalAssociatedFields = new List<RemoteField>();
            try
            {
            _destinationList.Reset(DateTimeKind.Unspecified);
            foreach (DataColumn sharePointMetadataColumn in _listCache.FolderMetadataAssociatedFields)
            {
                try
                {                    
                RemoteField externalField = null;
                externalField = _listCache.ExternalSourceAssociatedFields[sharePointMetadataColumn];
                // Same filter as SetMetadataValues, except that for task type қ() membership is
                // tested by column name in _SpecificValueColumns.
                if (externalField == null || (string.Compare(ListManagement.i.ix(),externalField.GetTitle(), true, CultureInfo.InvariantCulture) == 0) || (string.Compare(ListManagement.i.hx(),externalField.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) || string.Compare(ListManagement.i.bw(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.bv(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.fc(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.fd(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.λ(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.hz(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.mg(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.ey(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.hr(),externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || externalAssociatedFields.Contains(externalField) || HasReferenceFieldToBeSkipped(targetFolder, externalField) || ((_taskType == ListManagement.i.қ()) && (!_SpecificValueColumns.Contains(sharePointMetadataColumn.ColumnName))))
                    continue;
                externalAssociatedFields.Add(externalField);
                string metadataMappedSource = string.Empty;
                // The loop does not break, so the last mapping whose Destination matches wins. A
                // column with Source "Approved" writes "Approved". A column with no matching
                // mapping writes an empty string.
                foreach (MappingColumns mappedSourceColumn in _mappingSettings.ColumnMapping.Columns)
                {
                    if (string.Equals(mappedSourceColumn.Destination, sharePointMetadataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        metadataMappedSource = mappedSourceColumn.Source.Trim();
                    }
                }
                string changedBy = string.Empty;
                string compiledMetadataName = string.Empty;
                compiledMetadataName = SetMetadataValue(targetFolder, externalField, metadataMappedSource, out changedBy);
                PerformMandantoryFieldCheck(externalField, metadataMappedSource, changedBy, compiledMetadataName, errorBuilder, ref mandatoryFieldValueError);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.ml(), ex.Message);
            }
            }
            if (errorBuilder.Length == 0)
            {
                return string.Empty;
            }
            else
            {
                return errorBuilder.ToString();
            }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.ml(), ex.Message);
            }
            finally
            {
                _destinationList.Reset(DateTimeKind.Utc);
            }
            return string.Empty;
        }

        /// <summary>
        /// Writes to each folder field a value computed by Evaluate for that column, then retries
        /// with the default value, the user template and the domain template while SetMetadataValue
        /// keeps returning non-empty text. Evaluate's error text is added to the returned messages.
        /// The list date kind, the flag and the returns work as in SetMetadataValues.
        /// </summary>
        private string SetFunctionValuesforFolder(RemoteFolder targetFolder, DataRow metadataRow, out bool mandatoryFieldValueError) 
        {
            System.Text.StringBuilder errorBuilder = new System.Text.StringBuilder();
            mandatoryFieldValueError = false;
            List<RemoteField> externalAssociatedFields = new List<RemoteField>();
            MappingColumns mappedColumn = null;
            try
            {
            _destinationList.Reset(DateTimeKind.Unspecified);
            foreach (DataColumn sharePointMetadataColumn in _listCache.FolderMetadataAssociatedFields)
            {
                try
                {                    
                RemoteField externalField = null;
                externalField = _listCache.ExternalSourceAssociatedFields[sharePointMetadataColumn];
                // Unlike the other two methods, a column must be in _FunctionValueColumns whatever
                // the task type is.
                if (externalField == null || (string.Compare(ListManagement.i.ix(), externalField.GetTitle(), true, CultureInfo.InvariantCulture) == 0) || (string.Compare(ListManagement.i.hx(), externalField.GetInternalName(), true, CultureInfo.InvariantCulture) == 0) || string.Compare(ListManagement.i.bw(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.bv(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.fc(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.fd(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.λ(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.hz(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.mg(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.ey(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(ListManagement.i.hr(), externalField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || (externalAssociatedFields.Contains(externalField)) || HasReferenceFieldToBeSkipped(targetFolder, externalField) || !_FunctionValueColumns.Contains(sharePointMetadataColumn.ColumnName))
                    continue;
                externalAssociatedFields.Add(externalField);
                string metadataMappedSource = string.Empty;
                string metadataValue = string.Empty;
                foreach (MappingColumns mappedSourceColumn in _mappingSettings.ColumnMapping.Columns)
                {
                    if (string.Equals(mappedSourceColumn.Destination, sharePointMetadataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = mappedSourceColumn;
                        // Indexing the row by the mapping's Source throws if the row has no such
                        // column. The inner catch then logs it and skips the field before Evaluate
                        // is reached.
                        metadataMappedSource = metadataRow[mappedSourceColumn.Source].ToString().Trim();
                        // Only the first mapping whose Destination matches is used. If none
                        // matches, metadataValue stays empty and Evaluate is not called.
                        // _FunctionerrorMessage is a field, so it keeps the last message Evaluate
                        // produced.
                        metadataValue = Evaluate(sharePointMetadataColumn.ColumnName, metadataRow, out _FunctionerrorMessage);
                        if (!string.IsNullOrEmpty(_FunctionerrorMessage))
                        {
                            // Each Evaluate message is added to the returned text as mh(), the
                            // destination column, mi(), then the message.
                            errorBuilder.Append(ListManagement.i.mh() + mappedSourceColumn.Destination + ListManagement.i.mi() + _FunctionerrorMessage);
                        }
                        break;
                    }
                }
                string changedBy = string.Empty;
                string compiledMetadataName = string.Empty;
                compiledMetadataName = SetMetadataValue(targetFolder, externalField, metadataValue, out changedBy);
                if (!string.IsNullOrEmpty(compiledMetadataName))
                {
                    // Default-value retry, as in SetMetadataValues. mappedColumn also persists
                    // across columns here, and і() drops the field before its mandatory check.
                    if (mappedColumn != null)
                    {
                        if(string.Equals(mappedColumn.Destination, sharePointMetadataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (string.Equals(mappedColumn.DefaultValue, ListManagement.i.і(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                continue;
                            }
                            else
                            {
                                metadataValue = mappedColumn.DefaultValue.Trim();
                            }
                        }
                        compiledMetadataName = SetMetadataValue(targetFolder, externalField, metadataValue, out changedBy);
                    }
                }
                if (!string.IsNullOrEmpty(compiledMetadataName))
                {
                    // The user template is loaded here, as in SetMetadataValues, so a domain
                    // template left in _permissionMappingSettings by earlier work is not used.
                    _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                    if (_permissionMappingSettings != null)
                    {
                        if (_permissionMappingSettings.PermissionsMapping.UsersList.Count > 0)
                        {
                            List<MappingUsers> userMapping = _permissionMappingSettings.PermissionsMapping.UsersList;
                            String updateUserName = String.Empty;
                            foreach (MappingUsers mappedUser in userMapping)
                            {
                                // The comparison is exact apart from case, with no trimming. When
                                // nothing matches, nothing is written.
                                if (string.Equals(mappedUser.Source, metadataValue, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    updateUserName = mappedUser.Destination;
                                    break;
                                }
                            }
                            // A user mapping is written only when one matched. The domain step
                            // below still starts from metadataValue, not from the mapped user
                            // name.
                            if (!string.IsNullOrEmpty(updateUserName))
                            {
                                compiledMetadataName = SetMetadataValue(targetFolder, externalField, updateUserName, out changedBy);
                            }
                        }
                    }
                    // The domain step runs only if the user step left SetMetadataValue still
                    // returning non-empty text, and only when the domain template has at least one
                    // entry.
                    if (!string.IsNullOrEmpty(compiledMetadataName))
                    {
                        var domainMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                        if (domainMappingSettings != null)
                        {
                              if (domainMappingSettings.PermissionsMapping.DomainsList.Count > 0)
                              {
                              List<MappingDomains> domainMapping = domainMappingSettings.PermissionsMapping.DomainsList;
                              string updatedDomain = string.Empty;
                              NTFSAttributeReader fileHelper = new NTFSAttributeReader();
                              string metadataValueUserDomain = fileHelper.GetUserDomain(metadataValue);
                              string metadataValueUserName = fileHelper.GetUserName(metadataValue);
                              foreach (MappingDomains mappedDomain in domainMapping)
                              {
                                  // Source is compared whole, ignoring case, without comma
                                  // splitting or trimming, unlike SetMetadataValues. The
                                  // name-first form also joins with mk() here instead of ee().
                                  if (string.Equals(mappedDomain.Source, metadataValueUserDomain, StringComparison.InvariantCultureIgnoreCase))
                                  {
                                      if (mappedDomain.Destination.Contains(ListManagement.i.gn()))
                                      {
                                          updatedDomain = metadataValueUserName + ListManagement.i.mj() + mappedDomain.Destination;
                                          break;
                                      }
                                      else
                                      {
                                          updatedDomain = mappedDomain.Destination + ListManagement.i.mk() + metadataValueUserName;
                                          break;
                                      }
                                  }
                                }
                                   // When no domain mapping matched, updatedDomain is still empty,
                                   // so this write is made with an empty string.
                                   compiledMetadataName = SetMetadataValue(targetFolder, externalField, updatedDomain, out changedBy);
                               }
                          }
                        }
                    }
                // The check receives the evaluated or default value, not the user or domain name
                // that was written.
                PerformMandantoryFieldCheck(externalField, metadataValue, changedBy, compiledMetadataName, errorBuilder, ref mandatoryFieldValueError);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.ml(), ex.Message);
            }
            }
            if (errorBuilder.Length == 0)
            {
                return string.Empty;
            }
            else
            {
                return errorBuilder.ToString();
            }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.ml(), ex.Message);
            }
            finally
            {
                _destinationList.Reset(DateTimeKind.Utc);
            }
            return string.Empty;
        }

        /// <summary>
        /// Selects the list content type named contentTypeName and stamps its name and Id onto the
        /// folder. Returns an empty string on success or when the name is null, and returns
        /// formatted message text otherwise. _destinationContentType is left set for
        /// PerformMandantoryFieldCheck.
        /// </summary>
        private string SetContentType(RemoteFolder targetFolder, string contentTypeName)
        {
            string result = "";
            string mdAttrName = "";
            string mdAttrValue = "";
            try
            {
                // Cleared first, so a null name leaves no content type from an earlier folder in
                // force.
                _destinationContentType = null;
                if (contentTypeName != null)
                {
                  _destinationContentType = _destinationList.GetContentType(contentTypeName.Trim());
                                        // The content type is applied only when its Id starts with
                                        // mc(), ignoring case. A content type found with another
                                        // Id prefix yields the md() message but stays in
                                        // _destinationContentType.
                                        if (_destinationContentType != null && _destinationContentType.Id.StartsWith(ListManagement.i.mc(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                    // CompileValue fills mdAttrName through ref, and that compiled form is what is
                    // written. Both variables are reused for the Id field on the next two lines.
                    _listCache.ContentTypeField.CompileValue(_destinationContentType.Name, ref mdAttrName, ref mdAttrValue, false);
                    targetFolder.SetFieldValue(_listCache.ContentTypeField.GetInternalName(), mdAttrName);
                    _listCache.ContentTypeIDField.CompileValue(_destinationContentType.Id, ref mdAttrName, ref mdAttrValue, false);
                    targetFolder.SetFieldValue(_listCache.ContentTypeIDField.GetInternalName(), mdAttrName);
                }
                else
                {
                    result = string.Format(ListManagement.i.md(), contentTypeName);
                }                                            
                // A name that is not found replaces the md() message with me(). The md() text
                // survives only for a content type that was found but rejected.
                if (_destinationContentType == null)
                { 
                    result = string.Format(ListManagement.i.me(), contentTypeName); 
                }
            }                                            
            return result;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cc(), ListManagement.i.mf(), ex.Message);
            }
            return "";
        }

           /// <summary>
           /// Records the list's template type and base type as strings in _listType and _baseType.
           /// A null list leaves both empty. If GetBaseType throws after _listType was set, only
           /// _listType keeps its value and the exception is logged.
           /// </summary>
           private void GatherDestinationListInformation(RemoteList list)
                {
            _listType = string.Empty;
            _baseType = string.Empty;
            try
                {
                if (list != null)
                    {
                    _listType = list.GetListTemplateType().ToString();
                    _baseType = list.GetBaseType().ToString();
                }
            }
            catch (Exception ex)
                {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.lz(), ListManagement.i.mb(), ex.Message);
            }
        }



    /// <summary>
    /// Sends one value to the SetMetadataValue overload that matches the object's runtime type and
    /// passes back only the out value. The overload's return string is discarded. For any other
    /// type, or on an exception, compiledMetadataValue stays null.
    /// </summary>
    private void SetMetadata(RemoteObject remoteObject, RemoteField field, string metadataValue, out string compiledMetadataValue)
    {
        compiledMetadataValue = null;
        try
        {
            // GetType().Equals matches the exact type only, so an instance of a class derived from
            // RemoteFolder or RemoteFile falls through with nothing written.
            if (typeof(RemoteFolder).Equals(remoteObject.GetType()))
            {
                RemoteFolder folder = null;
                folder = remoteObject as RemoteFolder;
                SetMetadataValue(folder, field, metadataValue, out compiledMetadataValue);
                folder = null;
            }
            else if (typeof(RemoteFile).Equals(remoteObject.GetType()))
            {
                RemoteFile file = null;
                file = remoteObject as RemoteFile;
                SetMetadataValue(file, field, metadataValue, out  compiledMetadataValue);
                file = null;
            }
        }
        catch (Exception ex)
        {
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.lz(), ListManagement.i.ma(), ex.Message);
        }
    }

    /// <summary>
    /// Decides whether a field lacks a required value, sets mandatoryFieldValueError and appends
    /// ej() + title + lx() to builder. The flag is never cleared here. For cached choice-type
    /// fields it also adds the written values to the cached choice list. Whatever happens, a
    /// non-empty result is appended afterwards.
    /// </summary>
    private void PerformMandantoryFieldCheck(RemoteField field, string metadataValue, string compiledValue, string result, System.Text.StringBuilder builder, ref bool mandatoryFieldValueError)
    {
        bool hasField = false;

        try
        {
            // With no content type selected, every field counts. Otherwise only fields listed in
            // the content type's FieldNames count.
            if (_destinationContentType == null)
            {
                hasField = true;
            }
            else
            {
                hasField = _destinationContentType.FieldNames.Contains(field.GetInternalName());
            }
            // Fields of type gg() or gh() that have an entry in _listCache.ChoiceFields are
            // handled entirely in this branch and then return, skipping the general check below.
            if (field.GetFieldType() == ListManagement.i.gg() || field.GetFieldType() == ListManagement.i.gh())
            {
                if (_listCache.ChoiceFields.ContainsKey(field))
                {
                    System.Collections.Specialized.StringCollection Values = _listCache.ChoiceFields[field];
                    if (metadataValue.StartsWith(ListManagement.i.lw()))
                    {
                        metadataValue.EndsWith(ListManagement.i.lw());
                    }
                    // Each non-blank part of the split value that is not already in the cached
                    // collection, compared with trimming and ignoring case, is added trimmed. The
                    // cache therefore grows with every new choice this task writes.
                    string[] AfterSplit = RpcText.SplitRpcMultiValueString(metadataValue);

                    foreach (string value in AfterSplit)
                    {
                        if (!string.IsNullOrEmpty(value.Trim()))
                        {
                            if (!(ContainsCaseInSensitive(Values, value)))
                            {
                                Values.Add(value.Trim());
                            }
                        }
                    }
                    // A value counts as missing when compiledValue is blank once every lw() is
                    // removed. For example, a value made only of lw() separators is empty. A null
                    // compiledValue throws here, and the catch logs it without flagging the field.
                    if ((hasField && (((_destinationContentType != null) || field.IsRequired()) && (field.GetDefaultValue() == string.Empty)) && ((compiledValue.Replace(ListManagement.i.lw(), "")).Trim() == string.Empty)))
                    {
                        mandatoryFieldValueError = true;
                        builder.AppendLine(ListManagement.i.ej() + field.GetTitle() + ListManagement.i.lx());
                    }
                    return;
                }
             }
            string fieldType = field.GetFieldType();
            // Fields of type ed() or ia() are never checked.
            if (fieldType == ListManagement.i.ed() || fieldType == ListManagement.i.ia())
            {
                return;
            }
            if (hasField)
            {
                // A field fails when it counts, is either under a content type or marked required,
                // has an empty default, and compiledValue is exactly empty. A null compiledValue
                // does not fail this test.
                if ((((_destinationContentType != null) || field.IsRequired()) && (field.GetDefaultValue() == string.Empty)) && (compiledValue == string.Empty))
                {
                    mandatoryFieldValueError = true;
                    builder.AppendLine(ListManagement.i.ej() + field.GetTitle() + ListManagement.i.lx());
                }
            }
        }
        catch (Exception ex)
        {
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.bx(), ListManagement.i.ly(), ex.Message);
        }
        finally
        {
            // Runs even after the early returns and after an exception. A non-empty result is
            // placed on its own line, preceded by a blank line when builder already holds text.
            if (result != string.Empty)
            {
                if (builder.Length != 0)
                {
                    builder.AppendLine();
                }
                builder.AppendLine(result);
            }
        }
    }

    /// <summary>
    /// Records the first source seen for each content type name. Later calls with a name already
    /// present keep the earlier source.
    /// </summary>
    private void AddContentTypeInUsedList(string contentTypeName, ContentTypeSource source)
    {
        if (!_listCache.UsedContentTypes.ContainsKey(contentTypeName))
        {
            _listCache.UsedContentTypes.Add(contentTypeName, source);
        }
    }

    /// <summary>
    /// Returns true when any element, trimmed, equals the trimmed target, ignoring case with the
    /// invariant culture. For example, " Red" matches "red ". An empty collection gives false.
    /// </summary>
    private bool ContainsCaseInSensitive(System.Collections.Specialized.StringCollection values, string targetValue)
    {
        Boolean isContains = false;
        targetValue = targetValue.Trim();
        foreach (string s in values)
        {
            if (string.Compare(s.Trim(), targetValue, true, CultureInfo.InvariantCulture) == 0)
            {
                isContains = true;
                break;
            }
        }
        return isContains;
    }
}
}
