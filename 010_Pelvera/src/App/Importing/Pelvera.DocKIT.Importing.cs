using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using System.Text;
using DSOFile;
using Export.Data;
using RemoteSiteModel;
using Controls = Pelvera.DocKIT.Controls;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {

        private MetadataValue ResolveFolderModifiedBy(Dictionary<string, object> columnValues, ContentItem contentItem, string filePath)
        {
            bool isAlternate = false;
            string message = string.Empty;
            string userName = string.Empty;
            string status = ImportMessages.UserNotFound();
            string userId = string.Empty;

            FileIdentity identity = null;
            MetadataValue metadataValue = null;
            Dictionary<string, object> values = null;
            string path = string.Empty;
            ContentItem item = null;
            try
            {

                metadataValue = new MetadataValue();
                item = contentItem;
                values = columnValues;
                path = filePath;

                identity = item.GetIdentity();
                metadataValue.DisplayName = ImportMessages.ModifiedByFieldName();
                if (importSettings != null)
                {
                    message = BuildByStatusText(false, false);
                    if (string.IsNullOrEmpty(message))
                    {
                        if (importSettings.MetadataSettings.ImportFolderModifiedBy)
                        {
                            string alternateValue = string.Empty;

                            switch (importSettings.MetadataSettings.FolderModifiedByOptions)
                            {
                                case Controls.SystemUserUpdateOptions.KeepEmpty:
                                    userName = string.Empty;
                                    break;
                                case Controls.SystemUserUpdateOptions.UseValue:

                                    userName = importSettings.MetadataSettings.FolderModifiedBy;
                                    status = identity.GetUserService().LookupUserId(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref userId);
                                    break;
                                case Controls.SystemUserUpdateOptions.UseValueQueryNT:
                                    userName = ProcessRenameExpression(importSettings.MetadataSettings.FolderModifiedBy, values, path, out message);
                                    status = identity.GetUserService().LookupUserId(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref userId);
                                    break;
                                case Controls.SystemUserUpdateOptions.UseValueQueryAD:
                                    if (values != null && values.Count > 0)
                                    {
                                        if (values.ContainsKey(importSettings.MetadataSettings.FolderModifiedBy.ToLower()))
                                        {
                                            userName = values[importSettings.MetadataSettings.FolderModifiedBy.ToLower()].ToString();
                                            status = identity.GetUserService().LookupUserId(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref userId);
                                        }
                                        else
                                        {
                                            message = ImportMessages.MissingColumnPrefix() + importSettings.MetadataSettings.FolderModifiedBy + ImportMessages.MissingColumnSuffix();
                                        }
                                    }
                                    break;
                                case Controls.SystemUserUpdateOptions.UseExistingValue:
                                    if (Method != ImportMessages.FolderMethod())
                                    {
                                        message = ReadCustomProperty(path, importSettings.MetadataSettings.FolderModifiedBy, ref userName);
                                    }
                                    else
                                    {
                                        message = ImportMessages.CustomPropertyUnavailable();
                                    }
                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                    {
                                        status = identity.GetUserService().LookupUserId(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref userId);
                                    }
                                    break;
                                case Controls.SystemUserUpdateOptions.UseExistingValueQueryNT:
                                    if (Method != ImportMessages.FolderMethod())
                                    {
                                        message = ReadDocumentProperty(path, importSettings.MetadataSettings.FolderModifiedBy, ref userName);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DocumentPropertyUnavailable();
                                    }
                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                    {
                                        status = identity.GetUserService().LookupUserId(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref userId);
                                    }
                                    break;
                                case Controls.SystemUserUpdateOptions.CurrentUser:
                                    status = item.GetCurrentUserStatus();
                                    break;
                            }

                            if (string.IsNullOrEmpty(message))
                            {
                                if (status == ImportMessages.UserNotFound())
                                {
                                    message = ImportMessages.UserNotFoundPrefix() + userName + ImportMessages.UserMessageSuffix();
                                }
                                else if (status == ImportMessages.UserInvalid())
                                {
                                    message = ImportMessages.UserInvalidPrefix() + userName + ImportMessages.UserMessageSuffix();
                                }
                                if (!string.IsNullOrEmpty(message))
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.FolderModifiedByLogFormat(), message);
                                }
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.FolderModifiedByLogFormat(), message);
                            }

                            if (status == ImportMessages.UserNotFound() || status == ImportMessages.UserInvalid())
                            {
                                if (importSettings.MetadataSettings.AlternateFolderModifiedByType == Controls.AlternatevlaueType.UseValue)
                                {
                                    message = ImportMessages.AlternateUserPrefix() + Path + ImportMessages.AlternateUserSuffix();
                                    isAlternate = true;
                                }
                                else
                                {
                                    status = ResolveUserId(identity, importSettings.MetadataSettings.AlternateFolderModifiedBy, ref userId);
                                    alternateValue = ImportMessages.AlternateUserPrefix() + importSettings.MetadataSettings.AlternateFolderModifiedBy + ImportMessages.AlternateUserSuffix();
                                    if (status != ImportMessages.UserNotFound() && status != ImportMessages.UserInvalid())
                                    {
                                        isAlternate = true;
                                    }
                                }
                            }

                            if (status == ImportMessages.UserNotFound() || status == ImportMessages.UserInvalid())
                            {
                                string mappedUser = "";
                                status = ResolveMappedUser(identity, out mappedUser, userName, ImportMessages.ModifiedByFieldName(), ref userId);
                                alternateValue = mappedUser;
                                if (status != ImportMessages.UserNotFound() && status != ImportMessages.UserInvalid())
                                {
                                    isAlternate = true;
                                }
                            }

                            if (!string.IsNullOrEmpty(alternateValue))
                            {
                                message = alternateValue;
                            }
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (isAlternate)
                                {
                                    metadataValue.WarningMessage = message;
                                }
                                else
                                {
                                    metadataValue.ErrorMessage = CombinePath(ImportMessages.FolderModifiedByError(), message);
                                }
                            }
                        }
                    }
                    else
                    {
                        metadataValue.ErrorMessage = CombinePath(ImportMessages.FolderModifiedByError(), message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.FolderModifiedByFailed(), ex.Message);
            }
            metadataValue.Value = status;
            metadataValue.UserId = userId;
            return metadataValue;
        }

        private IEnumerable<MetadataValue> BuildColumnValues(Dictionary<string, object> columnValues, FileIdentity fileIdentity, CallbackContracts.DocumentItem documentItem, ContentItem contentItem, ContentTypeId contentTypeId, Dictionary<System.Data.DataColumn, CacheKey> columns)
        {

            List<MetadataValue> metadataValues = null;

            FileIdentity identity = null;
            Dictionary<string, object> values = null;
            CallbackContracts.DocumentItem document = null;
            ContentTypeId contentType = null;
            ContentItem item = null;
            Dictionary<System.Data.DataColumn, CacheKey> mappedColumns = null;
            Dictionary<string, string> existingValues = null;

            try
            {
                existingValues = new Dictionary<string, string>();
                identity = fileIdentity;
                values = columnValues;
                document = documentItem;
                item = contentItem;
                contentType = contentTypeId;
                mappedColumns = columns;

                if (values != null)
                {
                    existingValues = identity.GetExistingValues(item);
                    if (mappedColumns != null && mappedColumns.Count > 0)
                    {
                        metadataValues = new List<MetadataValue>();

                        foreach (CacheKey column in mappedColumns.Values)
                        {
                            Dictionary<string, object> sourceValues = values;
                            MetadataValue metadataValue = new MetadataValue();
                            string value = string.Empty;
                            string message = string.Empty;
                            string fieldValue = string.Empty;

                            try
                            {
                                metadataValue.DisplayName = column.GetDisplayName();
                                metadataValue.InternalName = column.GetInternalName();
                                if (sourceValues != null && sourceValues.Count > 0)
                                {
                                    if (sourceValues.ContainsKey(column.GetDisplayName().ToLower()))
                                    {
                                        value = sourceValues[column.GetDisplayName().ToLower()].ToString().Trim();
                                    }
                                    else
                                    {
                                        message = ImportMessages.ColumnPrefix() + column.GetDisplayName() + ImportMessages.ColumnNotFoundSuffix();
                                        value = "";
                                    }
                                }

                                if (!string.IsNullOrEmpty(message))
                                {
                                    message = message + ImportMessages.MessageSeparator() + ResolveFieldValue(document, column, value, out fieldValue);
                                }
                                else
                                {
                                    message = ResolveFieldValue(document, column, value, out fieldValue);
                                }

                                if (!string.IsNullOrEmpty(message) || string.IsNullOrEmpty(fieldValue.Replace(ImportMessages.MultiValueDelimiter(), "").Trim()))
                                {
                                    if (contentType == null || contentType.FieldNames.Contains(column.GetInternalName()))
                                    {
                                        bool isRequired = contentType == null ? column.IsRequired() : true;
                                        bool hasExistingValue = existingValues.ContainsKey(column.GetInternalName());
                                        bool isPlainItem = typeof(ContentItem).Equals(document.GetType()) && contentType == null;
                                        if (isRequired && column.GetDefaultValue() == string.Empty && !hasExistingValue && fieldValue.Replace(ImportMessages.MultiValueDelimiter(), "").Trim() == string.Empty && !isPlainItem)
                                        {
                                            if (string.IsNullOrEmpty(message))
                                            {
                                                message = ImportMessages.ColumnPrefix() + column.GetDisplayName() + ImportMessages.RequiredValueSuffix();
                                            }
                                            else
                                            {
                                                message = message + ImportMessages.RequiredValueSeparator() + column.GetDisplayName() + ImportMessages.RequiredValueSuffix();
                                            }
                                            metadataValue.IsRequired = isRequired;
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                message = ex.Message;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ColumnValuesFailed(), column.GetDisplayName(), ex.Message);
                            }
                            metadataValue.ErrorMessage = message;
                            metadataValue.Value = fieldValue;
                            metadataValues.Add(metadataValue);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ColumnValuesFailed(), ex.Message);
            }

            return metadataValues;
        }

        private IEnumerable<MetadataValue> BuildMappedColumnValues(Dictionary<string, object> columnValues, FileIdentity fileIdentity, CallbackContracts.DocumentItem documentItem, ContentItem contentItem, ContentTypeId contentTypeId,
            Dictionary<Controls.MappingColumns, CacheKey> columns, string filePath = "", _OleDocumentProperties documentProperties = null)
        {
            List<MetadataValue> metadataValues = null;
            Dictionary<string, object> values = null;
            CallbackContracts.DocumentItem document = null;
            ContentTypeId contentType = null;
            Dictionary<Controls.MappingColumns, CacheKey> mappedColumns = null;
            _OleDocumentProperties properties = null;
            string path = string.Empty;
            FileIdentity identity = null;
            ContentItem item = null;
            Dictionary<string, string> existingValues = null;
            try
            {
                existingValues = new Dictionary<string, string>();
                identity = fileIdentity;
                values = columnValues;
                document = documentItem;
                item = contentItem;
                contentType = contentTypeId;
                mappedColumns = columns;
                properties = documentProperties;
                path = filePath;
                existingValues = identity.GetExistingValues(item);
                if (mappedColumns != null && mappedColumns.Count > 0)
                {
                    metadataValues = new List<MetadataValue>();
                    foreach (var column in mappedColumns)
                    {
                        Dictionary<string, object> sourceValues = values;
                        MetadataValue metadataValue = new MetadataValue();
                        Controls.MappingColumns mappingColumn = column.Key;
                        CacheKey targetColumn = column.Value;
                        string message = string.Empty;
                        string defaultValue = string.Empty;
                        string value = string.Empty;
                        string propertyValue = string.Empty;
                        string fieldValue = string.Empty;
                        string userValue = string.Empty;

                        try
                        {
                            metadataValue.DisplayName = targetColumn.GetDisplayName();
                            metadataValue.InternalName = targetColumn.GetInternalName();
                            defaultValue = mappingColumn.DefaultValue;
                            value = ReadColumnValue(mappingColumn, sourceValues, path, properties, out message);

                            if (!string.IsNullOrEmpty(message))
                            {
                                message = message + ImportMessages.MessageSeparator() + ResolveFieldValue(document, targetColumn, value, out fieldValue);
                            }
                            else
                            {
                                message = ResolveFieldValue(document, targetColumn, value, out fieldValue);
                            }

                            if (!string.IsNullOrEmpty(message) || string.IsNullOrEmpty(fieldValue.Replace(ImportMessages.MultiValueDelimiter(), "").Trim()))
                            {
                                if (contentType == null || contentType.FieldNames.Contains(targetColumn.GetInternalName()))
                                {
                                    bool isRequired = contentType == null ? targetColumn.IsRequired() : true;
                                    bool hasExistingValue = existingValues.ContainsKey(targetColumn.GetInternalName());
                                    bool isPlainItem = typeof(ContentItem).Equals(document.GetType()) && contentType == null;
                                    if (isRequired && targetColumn.GetDefaultValue() == string.Empty && !hasExistingValue && fieldValue.Replace(ImportMessages.MultiValueDelimiter(), "").Trim() == string.Empty && !isPlainItem)
                                    {
                                        if (string.IsNullOrEmpty(message))
                                        {
                                            message = ImportMessages.ColumnPrefix() + targetColumn.GetDisplayName() + ImportMessages.RequiredValueSuffix();
                                        }
                                        else
                                        {
                                            message = message + ImportMessages.RequiredValueSeparator() + targetColumn.GetDisplayName() + ImportMessages.RequiredValueSuffix();
                                        }
                                        metadataValue.IsRequired = isRequired;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (!string.IsNullOrEmpty(defaultValue) && !string.Equals(defaultValue, ImportMessages.NoDefaultValue(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    propertyValue = ResolveColumnValue(document, targetColumn, identity, defaultValue, out fieldValue);
                                    if (string.IsNullOrEmpty(propertyValue))
                                    {
                                        message = string.Empty;
                                        metadataValue.IsRequired = false;
                                    }
                                    else
                                    {
                                        message = propertyValue;
                                    }
                                }
                                if (!string.IsNullOrEmpty(message))
                                {
                                    if (targetColumn.GetFieldType() == ImportMessages.UserFieldType() || targetColumn.GetFieldType() == ImportMessages.UserMultiFieldType())
                                    {
                                        if (!string.IsNullOrEmpty(FormatSource.Current.UserMappingFile) || !string.IsNullOrEmpty(FormatSource.Current.DomainMappingFile))
                                        {
                                            userValue = ResolveUserList(document, targetColumn, identity, value, out fieldValue);
                                            if (string.IsNullOrEmpty(userValue))
                                            {
                                                message = string.Empty;
                                                metadataValue.IsRequired = false;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            message = ex.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.MappedColumnFailed(), mappingColumn.dataType, targetColumn.GetDisplayName(), path, ex.Message);
                        }
                        metadataValue.ErrorMessage = message;
                        metadataValue.Value = fieldValue;
                        metadataValues.Add(metadataValue);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.MappedColumnsFailed(), path, ex.Message);
            }
            return metadataValues;
        }

        private Dictionary<CacheKey, StringCollection> CollectMultiValueColumns(List<MetadataValue> metadataValues, Dictionary<CacheKey, StringCollection> pendingValues)
        {
            Dictionary<CacheKey, StringCollection> collectedValues = null;
            try
            {

                collectedValues = new Dictionary<CacheKey, StringCollection>();

                foreach (var pendingItem in pendingValues)
                {
                    var value = string.Empty;
                    var collection = pendingItem.Value;
                    var column = pendingItem.Key;
                    string[] items = null;

                    var matches = metadataValues.Cast<MetadataValue>().Where(metadataValue => metadataValue.InternalName == column.GetInternalName());
                    if (matches.Count() > 0)
                    {
                        value = matches.First().Value.ToString();
                    }

                    if (value.StartsWith(ImportMessages.MultiValueDelimiter()) && value.EndsWith(ImportMessages.MultiValueDelimiter()))
                    {
                        items = Pelvera.Windows.Application.Text.RpcText.SplitRpcMultiValueString(value);
                    }
                    else
                    {
                        items = value.Split(new char[] { ';' });
                    }

                    foreach (var item in items)
                    {
                        string newItem = string.Empty;
                        if (!CacheKey.ContainsValue(collection, item, ref newItem))
                        {
                            collection.Add(newItem.Trim());
                        }
                    }

                    items = null;
                    collectedValues.Add(pendingItem.Key, collection);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.MultiValueColumnsFailed(), ex.Message);
            }
            return pendingValues;

        }

        private string ResolveColumnValue(CallbackContracts.DocumentItem documentItem, CacheKey column, FileIdentity identity, string value, out string fieldValue)
        {
            string propertyValue = string.Empty;

            CallbackContracts.DocumentItem document = null;
            CacheKey targetColumn = null;
            string columnValue = string.Empty;
            fieldValue = string.Empty;
            try
            {
                document = documentItem;
                targetColumn = column;
                columnValue = value;
                propertyValue = ResolveFieldValue(document, targetColumn, columnValue, out fieldValue);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ColumnValueFailed(), ex.Message);
                propertyValue = ex.Message;
            }
            return propertyValue;
        }

        private string ResolveUserList(CallbackContracts.DocumentItem documentItem, CacheKey column, FileIdentity fileIdentity, string value, out string fieldValue)
        {
            string propertyValue = string.Empty;
            CallbackContracts.DocumentItem document = null;
            CacheKey targetColumn = null;
            FileIdentity identity = null;
            string userValues = string.Empty;
            fieldValue = string.Empty;
            try
            {
                document = documentItem;
                targetColumn = column;
                identity = fileIdentity;
                userValues = value;
                string[] users = userValues.Split(';');
                string accountName = string.Empty;
                string userId = string.Empty;
                StringBuilder resolvedUsers = new StringBuilder();
                string status = ImportMessages.UserNotFound();
                foreach (string user in users)
                {
                    if (userMappings != null && userMappings.Count > 0)
                    {
                        foreach (Controls.MappingUsers mapping in userMappings)
                        {
                            accountName = user;

                            if (string.Equals(mapping.Source.Trim(), user.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                accountName = mapping.Destination;
                                break;
                            }
                        }
                        status = identity.GetUserService().LookupUserId(accountName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref userId);
                    }

                    if (status == ImportMessages.UserNotFound() || status == ImportMessages.UserInvalid())
                    {
                        if (domainMappings != null && domainMappings.Count > 0)
                        {
                            string domainName = accountNameParser.GetDomain(user);
                            string loginName = accountNameParser.GetUserName(user);
                            accountName = user;

                            foreach (Controls.MappingDomains domain in domainMappings)
                            {
                                string[] sourceDomains = domain.Source.Split(',');
                                foreach (string sourceDomain in sourceDomains)
                                {
                                    if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (domain.Destination.Contains('.'))
                                        {
                                            accountName = loginName + ImportMessages.AtSign() + domain.Destination;
                                            break;
                                        }
                                        else
                                        {
                                            accountName = domain.Destination + ImportMessages.DomainSeparator() + loginName;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    resolvedUsers.Append(accountName + ImportMessages.ValueSeparator());
                }

                if (!string.IsNullOrEmpty(resolvedUsers.ToString()))
                {
                    userValues = resolvedUsers.ToString().Trim().TrimEnd(';');
                }

                if (!string.IsNullOrEmpty(userValues))
                {
                    propertyValue = ResolveFieldValue(document, targetColumn, resolvedUsers.ToString().Trim().TrimEnd(';'), out fieldValue);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.UserListFailed(), ex.Message);
                propertyValue = ex.Message;
            }
            return propertyValue;
        }

        private List<MetadataValue> BuildFolderResults(Dictionary<string, object> columnValues, FileIdentity fileIdentity, CallbackContracts.DocumentItem documentItem, MappingSet mappingSet, string filePath)
        {
            bool isFile = false;
            string approvalStatus = string.Empty;
            string path = string.Empty;


            List<MetadataValue> metadataValues = null;
            Dictionary<string, object> values = null;
            FileIdentity identity = null;
            MappingSet mappings = null;
            CallbackContracts.DocumentItem document = null;
            MetadataValue[] results = null;
            try
            {
                metadataValues = new List<MetadataValue>();
                identity = fileIdentity;
                document = documentItem;
                mappings = mappingSet;
                values = columnValues;
                path = filePath;
                if (typeof(ContentFile).Equals(document.GetType()))
                {
                    results = new MetadataValue[8];
                    isFile = true;
                    ContentFile file = null;
                    file = document as ContentFile;

                    results[0] = BuildContentTypeValue(values, identity, file, mappings.ContentTypeColumn, mappings.ContentTypeIdColumn, path);
                    results[1] = BuildApprovalStatusValue(values, identity, path);



                    if (results[1].Value != null)
                    {
                        approvalStatus = results[1].Value.ToString();
                    }

                    results[2] = BuildApproverCommentValue(values, approvalStatus, path);
                    results[3] = BuildCreatedDateValue(values, path);

                    results[4] = BuildModifiedDateMetadata(values, identity, file, path);
                    results[5] = BuildCreatedByMetadata(values, identity, path);
                    results[6] = BuildModifiedByMetadata(values, file, path);
                    results[7] = BuildCheckInComment(values, path);

                }
                else if (typeof(ContentItem).Equals(document.GetType()))
                {
                    results = new MetadataValue[7];
                    ContentItem item = null;
                    item = document as ContentItem;
                    results[0] = BuildFolderContentType(values, identity, item, mappings.ContentTypeColumn, mappings.ContentTypeIdColumn, path);

                    results[1] = ResolveContentApprovalStatus(values, identity, path);
                    if (results[1].Value != null)
                    {
                        approvalStatus = results[1].Value.ToString();
                    }

                    results[2] = ResolveApproverComments(values, approvalStatus, path);
                    results[3] = ResolveFolderCreatedDate(values, path);

                    results[4] = ResolveFolderModifiedDate(values, identity, item, path);
                    results[5] = ResolveFolderCreatedBy(values, identity, path);
                    results[6] = ResolveFolderModifiedBy(values, item, path);
                }

                metadataValues.Add(results[0]);
                metadataValues.Add(results[1]);
                metadataValues.Add(results[2]);
                metadataValues.Add(results[3]);
                metadataValues.Add(results[4]);
                metadataValues.Add(results[5]);
                metadataValues.Add(results[6]);
                if (isFile)
                {
                    metadataValues.Add(results[7]);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.FolderResultsFailed(), path, ex.Message);
            }
            return metadataValues;
        }

    }
}
