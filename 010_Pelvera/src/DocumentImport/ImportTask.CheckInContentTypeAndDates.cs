/*
 * Resolves import metadata for each item into a MetadataResult whose Value the caller uses:
 * check-in comment, content type, approval status, approver comment, and created and modified
 * dates. Each method reads its option from MigrationSettings.MetadataSettings. The value comes
 * from configured text, a lowercased key in the item's property dictionary, a rename rule, or a
 * file or directory attribute of the source path. The content type, approval status and date
 * methods react to a failed source in the same order: log the message, try the configured
 * alternate, then report a warning when a fallback was applied or an error when none was.
 * Exceptions inside each method are logged rather than rethrown, and the result is returned with
 * whatever value had been reached.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Web;
using System.Windows.Forms;

using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WebParts;

using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.DocKITListManagement12;

using Pelvera.Windows.Application;

using ImportModel;
namespace DocumentImport
{
public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
{
/// <summary>
/// Builds the check-in comment. The comment starts as an empty string, so None, a missing column,
/// the remote task type on the attribute options, or an exception all produce an empty comment.
/// Like GetApproverComment, it fills no ErrorDescription or WarningDescription.
/// </summary>
private MetadataResult GetCheckInComment(System.Collections.Generic.Dictionary<string, object> properties, string sourcePath)
{
string errorMessage = string.Empty;
string comment = string.Empty;
MetadataResult result = null;
System.Collections.Generic.Dictionary<string, object> itemProperties = null;
string itemPath = string.Empty;
try
{
result = new MetadataResult();
itemProperties = properties;
itemPath = sourcePath;
result.Name = Resources.Messages.CheckInCommentLabel();
if (MigrationSettings != null)
{
switch (MigrationSettings.MetadataSettings.CheckInCommentOption)
{
case Pelvera.DocKIT.Controls.MetadataCheckInCommentOptions.None:
comment = string.Empty;
break;
case Pelvera.DocKIT.Controls.MetadataCheckInCommentOptions.Constant_Settings:
comment = ExpandPlaceholders(MigrationSettings.MetadataSettings.CheckInComments, true);
break;
case Pelvera.DocKIT.Controls.MetadataCheckInCommentOptions.Column:
// The configured column name is lowercased before lookup, so a match depends on the dictionary
// holding lowercase keys. A missing key leaves the comment empty without any message.
if (itemProperties != null && itemProperties.Count > 0 && itemProperties.ContainsKey(MigrationSettings.MetadataSettings.CheckInComments.ToLower()))
{
comment = itemProperties[MigrationSettings.MetadataSettings.CheckInComments.ToLower()].ToString();
}
break;
case Pelvera.DocKIT.Controls.MetadataCheckInCommentOptions.Rule:
comment = ApplyRenameRule(MigrationSettings.MetadataSettings.CheckInComments, itemProperties, itemPath, out errorMessage);
break;
case Pelvera.DocKIT.Controls.MetadataCheckInCommentOptions.Constant:
case Pelvera.DocKIT.Controls.MetadataCheckInCommentOptions.Script:
// Constant and Script both read a file attribute of the source path. For the remote task type the
// attribute is not read, and an unsupported message is set instead.
if (TaskType != Resources.Messages.RemoteTaskType())
{
comment = GetFileAttribute(MigrationSettings.MetadataSettings.CheckInComments, itemPath, out errorMessage);
}
else
{
errorMessage = Resources.Messages.CheckInCommentAttributeUnsupported();
}
break;
}
}
}
catch (System.Exception ex)
{
// The exception is logged, and the comment reached so far is still returned as Value.
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.CheckInCommentContext(), ex.Message);
}
result.Value = comment;
return result;
}
/// <summary>
/// Resolves the content type as a ColumnDefinition that ApplyNamedFieldValue fills by ref; that
/// helper returns a non-empty message on failure. After the option switch and any alternate
/// handling, a content type that is still null falls back to the field set's default column. The
/// fallback applies only when that column's Id starts with the folder content type prefix;
/// otherwise Value stays null.
/// </summary>
private MetadataResult GetContentType(System.Collections.Generic.Dictionary<string, object> properties, FieldSet fieldSet, DocumentSource documentSource, ColumnMapping sourceMapping, ColumnMapping targetMapping, string sourcePath)
{
string errorMessage = string.Empty;
bool isAlternateApplied = false;
MetadataResult result = null;
FieldSet fields = null;
DocumentSource source = null;
ColumnDefinition contentType = null;
System.Collections.Generic.Dictionary<string, object> itemProperties = null;
ColumnMapping sourceColumns = null;
ColumnMapping targetColumns = null;
string itemPath = string.Empty;
try
{
result = new MetadataResult();
itemProperties = properties;
source = documentSource;
sourceColumns = sourceMapping;
targetColumns = targetMapping;
itemPath = sourcePath;
fields = fieldSet;
if (MigrationSettings != null)
{
switch (MigrationSettings.MetadataSettings.FolderContentTypeOption)
{
case Pelvera.DocKIT.Controls.MetadataContentTypeOptions.None:
// None takes the default column directly, under the same prefix rule as the fallback at the end of
// the method.
if (fields.GetColumns() != null && fields.GetColumns().Count > 0)
{
contentType = fields.GetDefaultColumn();
if (contentType != null)
{
if (contentType.Id.StartsWith(Resources.Messages.FolderContentTypePrefix()))
{
ApplyNamedFieldValue(source, contentType.Name, sourceColumns, targetColumns, ref contentType);
}
else
{
contentType = null;
}
}
}
break;
case Pelvera.DocKIT.Controls.MetadataContentTypeOptions.Constant_Settings:
errorMessage = ApplyNamedFieldValue(source, MigrationSettings.MetadataSettings.FolderContentType, sourceColumns, targetColumns, ref contentType);
break;
case Pelvera.DocKIT.Controls.MetadataContentTypeOptions.Rule:
// A rule error is prefixed and reported without applying the rule's output, so the alternate
// handling below takes over.
string ruleValue = ApplyRenameRule(MigrationSettings.MetadataSettings.FolderContentType, itemProperties, itemPath, out errorMessage).ToString();
if (!string.IsNullOrEmpty(errorMessage))
{
errorMessage = Resources.Messages.DetailSeparator() + result.Name + Resources.Messages.ColonSeparator() + errorMessage;
}
else
{
errorMessage = ApplyNamedFieldValue(source, ruleValue, sourceColumns, targetColumns, ref contentType);
}
break;
case Pelvera.DocKIT.Controls.MetadataContentTypeOptions.Column:
// An empty or null property dictionary falls through with no message, which leaves the value to
// the default-column fallback.
if (itemProperties != null && itemProperties.Count > 0)
{
if (itemProperties.ContainsKey(MigrationSettings.MetadataSettings.FolderContentType.ToLower()))
{
errorMessage = ApplyNamedFieldValue(source, itemProperties[MigrationSettings.MetadataSettings.FolderContentType.ToLower()].ToString(), sourceColumns, targetColumns, ref contentType);
}
else
{
errorMessage = Resources.Messages.ColumnNotFoundPrefix() + MigrationSettings.MetadataSettings.FolderContentType + Resources.Messages.ColumnNotFoundSuffix();
}
}
break;
case Pelvera.DocKIT.Controls.MetadataContentTypeOptions.Constant:
case Pelvera.DocKIT.Controls.MetadataContentTypeOptions.Script:
string attributeValue = string.Empty;
if (TaskType != Resources.Messages.RemoteTaskType())
{
attributeValue = GetFileAttribute(MigrationSettings.MetadataSettings.FolderContentType, itemPath, out errorMessage);
}
else
{
errorMessage = Resources.Messages.ContentTypeAttributeUnsupported();
}
// The attribute text is applied only when it was read without error, which excludes the remote
// task type.
if (string.IsNullOrEmpty(errorMessage))
{
errorMessage = ApplyNamedFieldValue(source, attributeValue, sourceColumns, targetColumns, ref contentType);
}
break;
}
if (!string.IsNullOrEmpty(errorMessage))
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ContentTypeContext(), errorMessage);
// An empty alternate counts as "not configured". That case is still a warning that the default was
// applied, and the default-column fallback below supplies the value when the content type is still
// null.
if (!string.Equals(MigrationSettings.MetadataSettings.AlternateFolderContentType, "", System.StringComparison.InvariantCultureIgnoreCase))
{
errorMessage = ApplyNamedFieldValue(source, MigrationSettings.MetadataSettings.AlternateFolderContentType, sourceColumns, targetColumns, ref contentType);
if (string.IsNullOrEmpty(errorMessage))
{
isAlternateApplied = true;
errorMessage = Resources.Messages.AlternateAppliedPrefix() + MigrationSettings.MetadataSettings.AlternateFolderContentType + Resources.Messages.ContentTypeAlternateSuffix();
}
}
else
{
isAlternateApplied = true;
errorMessage = Resources.Messages.ContentTypeDefaultApplied();
}
}
// A failure with no applied fallback becomes an error under the content-type caption. An applied
// alternate or default is reported only as a warning.
if (!string.IsNullOrEmpty(errorMessage))
{
if (!isAlternateApplied)
{
result.ErrorDescription = CombinePath(Resources.Messages.ContentTypeCaption(), errorMessage);
}
else
{
result.WarningDescription = errorMessage;
}
}
}
else
{
// Without settings the content type is cleared, so the default-column fallback alone decides the
// value.
contentType = null;
}
// Runs after every path, failed ones included, so a lookup that produced nothing can still end
// with the field set's default content type.
if (contentType == null && fields.GetColumns() != null && fields.GetColumns().Count > 0)
{
contentType = fields.GetDefaultColumn();
if (contentType != null)
{
if (contentType.Id.StartsWith(Resources.Messages.FolderContentTypePrefix()))
{
errorMessage = ApplyNamedFieldValue(source, contentType.Name, sourceColumns, targetColumns, ref contentType);
}
else
{
contentType = null;
}
}
}
}
catch (System.Exception ex)
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ContentTypeContext(), ex.Message);
}
result.Value = contentType;
return result;
}
/// <summary>
/// Resolves the approval status as an SPContentApprovalStatusType. It starts at Pending, so None,
/// an empty property dictionary and an early exception all return Pending. BuildApprovalSuffix runs
/// first with the field set. A non-empty message from it skips every source and is stored as
/// ErrorDescription unchanged, without the caption.
/// </summary>
private MetadataResult GetApprovalStatus(System.Collections.Generic.Dictionary<string, object> properties, FieldSet fieldSet, string sourcePath)
{
bool isAlternateApplied = false;
string errorMessage = string.Empty;
MetadataResult result = null;
FieldSet fields = null;
System.Collections.Generic.Dictionary<string, object> itemProperties = null;
string itemPath = string.Empty;
Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
try
{
result = new MetadataResult();
itemProperties = properties;
fields = fieldSet;
itemPath = sourcePath;
result.Name = Resources.Messages.ApprovalStatusLabel();
if (MigrationSettings != null)
{
errorMessage = BuildApprovalSuffix(false, fields);
if (string.IsNullOrEmpty(errorMessage))
{
switch (MigrationSettings.MetadataSettings.FolderContentApprovalStatus)
{
case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.None:
errorMessage = string.Empty;
approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
break;
case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Column:
if (itemProperties != null && itemProperties.Count > 0)
{
if (itemProperties.ContainsKey(MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName.ToLower()))
{
// Each source's text goes through ParseApprovalStatus with the field set. That method reports a
// value it cannot parse through errorMessage, which drives the alternate handling below.
approvalStatus = ParseApprovalStatus(fields, itemProperties[MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName.ToLower()].ToString(), true, out errorMessage);
}
else
{
errorMessage = Resources.Messages.ColumnNotFoundPrefix() + MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName + Resources.Messages.ColumnNotFoundSuffix();
}
}
break;
case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Constant:
case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Script:
string attributeValue = string.Empty;
if (TaskType != Resources.Messages.RemoteTaskType())
{
attributeValue = GetFileAttribute(MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName, itemPath, out errorMessage);
}
else
{
errorMessage = Resources.Messages.ApprovalStatusAttributeUnsupported();
}
if (string.IsNullOrEmpty(errorMessage))
{
// Only the attribute path lowercases its text before parsing; the column, rule and settings paths
// pass their text as it is.
approvalStatus = ParseApprovalStatus(fields, attributeValue.ToLower().ToString(), true, out errorMessage);
}
break;
case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Rule:
string ruleValue = string.Empty;
ruleValue = ApplyRenameRule(MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName, itemProperties, itemPath, out errorMessage);
// An empty rule result skips parsing and keeps the current status. A rule error still triggers the
// alternate handling below.
if (!string.IsNullOrEmpty(ruleValue))
{
approvalStatus = ParseApprovalStatus(fields, ruleValue, true, out errorMessage);
}
break;
case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Constant_Settings:
// An empty setting keeps Pending and raises no message.
if (!string.IsNullOrEmpty(MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName))
{
approvalStatus = ParseApprovalStatus(fields, MigrationSettings.MetadataSettings.FolderContentApprovalStatusColumnName, true, out errorMessage);
}
break;
default:
errorMessage = string.Empty;
// Any other option value is cast numerically, so the status becomes the member with the same
// underlying number as the option.
approvalStatus = (Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType)MigrationSettings.MetadataSettings.FolderContentApprovalStatus;
break;
}
if (!string.IsNullOrEmpty(errorMessage))
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ApprovalStatusContext(), errorMessage);
// When the alternate parses, the result is a warning naming it. When no alternate is set, the
// status already held is kept and a "default applied" warning is issued. When the alternate fails
// to parse, the error stands.
if (!string.Equals(MigrationSettings.MetadataSettings.AlternateFolderContentApprovalStatus, "", System.StringComparison.InvariantCultureIgnoreCase))
{
approvalStatus = ParseApprovalStatus(fields, MigrationSettings.MetadataSettings.AlternateFolderContentApprovalStatus, true, out errorMessage);
if (string.IsNullOrEmpty(errorMessage))
{
isAlternateApplied = true;
errorMessage = Resources.Messages.AlternateAppliedPrefix() + MigrationSettings.MetadataSettings.AlternateFolderContentApprovalStatus + Resources.Messages.ApprovalStatusAlternateSuffix();
}
}
else
{
isAlternateApplied = true;
errorMessage = Resources.Messages.ApprovalStatusDefaultApplied();
}
}
// Without an applied fallback, the message gets the approval-status caption through CombinePath
// and becomes the error.
if (!string.IsNullOrEmpty(errorMessage))
{
if (!isAlternateApplied)
{
errorMessage = CombinePath(Resources.Messages.ApprovalStatusCaption(), errorMessage);
result.ErrorDescription = errorMessage;
}
else
{
result.WarningDescription = errorMessage;
}
}
}
else
{
// The suffix check's message is reported as it is: no caption and no log entry.
result.ErrorDescription = errorMessage;
}
}
}
catch (System.Exception ex)
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ApproverCommentContext(), ex.Message);
}
result.Value = approvalStatus;
return result;
}
/// <summary>
/// Resolves the approver comment only when the approval status option is not None; otherwise Value
/// is the empty string. The comment also stays empty for unmatched options, a missing column, or
/// the remote task type.
/// </summary>
private MetadataResult GetApproverComment(System.Collections.Generic.Dictionary<string, object> properties, string itemName, string sourcePath)
{
string comment = string.Empty;
string errorMessage = string.Empty;
MetadataResult result = null;
System.Collections.Generic.Dictionary<string, object> itemProperties = null;
string itemPath = string.Empty;
try
{
result = new MetadataResult();
itemProperties = properties;
itemPath = sourcePath;
result.Name = Resources.Messages.ApproverCommentLabel();
if (MigrationSettings != null && MigrationSettings.MetadataSettings.FolderContentApprovalStatus != Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.None)
{
switch (MigrationSettings.MetadataSettings.FolderApproverCommentsOption)
{
case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.Column:
if (itemProperties != null && itemProperties.Count > 0)
{
if (itemProperties.ContainsKey(MigrationSettings.MetadataSettings.FolderContentApprovalStatusComment.ToLower()))
{
comment = itemProperties[MigrationSettings.MetadataSettings.FolderContentApprovalStatusComment.ToLower()].ToString();
}
else
{
errorMessage = Resources.Messages.ColumnNotFoundPrefix() + MigrationSettings.MetadataSettings.FolderContentApprovalStatusComment + Resources.Messages.ColumnNotFoundSuffix();
}
}
break;
case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.Constant:
case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.Script:
if (TaskType != Resources.Messages.RemoteTaskType())
{
comment = GetFileAttribute(MigrationSettings.MetadataSettings.FolderContentApprovalStatusComment, itemPath, out errorMessage);
}
else
{
errorMessage = Resources.Messages.ApproverCommentAttributeUnsupported();
}
break;
case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.Rule:
comment = ApplyRenameRule(MigrationSettings.MetadataSettings.FolderContentApprovalStatusComment, itemProperties, itemPath, out errorMessage);
break;
case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.Constant_Settings:
// Constant_Settings replaces tokens using the item name. The check-in comment's constant option
// uses ExpandPlaceholders instead.
comment = ReplaceTokens(MigrationSettings.MetadataSettings.FolderContentApprovalStatusComment, itemName, false);
break;
}
}
}
catch (System.Exception ex)
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ApproverCommentContext(), ex.Message);
}
result.Value = comment;
return result;
}
/// <summary>
/// Resolves the folder created date. Value starts at DateTime.Now, so missing settings or a
/// disabled ImportFolderCreatedDate return the current time, while None returns MinValue.
/// UniversalValue is set only on the attribute path and is MinValue everywhere else.
/// BuildDateMetadataSuffix is checked first, and a non-empty message ends the lookup as a captioned
/// error.
/// </summary>
private MetadataResult GetCreatedDate(System.Collections.Generic.Dictionary<string, object> properties, string sourcePath)
{
bool isAlternateApplied = false;
string errorMessage = string.Empty;
System.DateTime createdDate = System.DateTime.Now;
System.DateTime createdDateUtc = System.DateTime.MinValue;
MetadataResult result = null;
System.Collections.Generic.Dictionary<string, object> itemProperties = null;
string itemPath = string.Empty;
try
{
result = new MetadataResult();
itemProperties = properties;
itemPath = sourcePath;
result.Name = Resources.Messages.CreatedDateLabel();
if (MigrationSettings != null)
{
errorMessage = BuildDateMetadataSuffix(false, true);
if (string.IsNullOrEmpty(errorMessage))
{
// When created-date import is turned off, no message is produced and Value keeps the starting
// DateTime.Now.
if (MigrationSettings.MetadataSettings.ImportFolderCreatedDate)
{
System.DateTime attributeDate;
string columnValue = string.Empty;
switch (MigrationSettings.MetadataSettings.FolderCreatedDateOptions)
{
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.None:
createdDate = System.DateTime.MinValue;
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Constant:
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Script:
attributeDate = System.DateTime.MinValue;
if (TaskType != Resources.Messages.RemoteTaskType())
{
// The attribute text is parsed before errorMessage is checked. If Parse throws, the outer catch
// logs it, and the result keeps DateTime.Now with a MinValue UniversalValue.
attributeDate = System.DateTime.Parse(GetDirectoryAttribute(MigrationSettings.MetadataSettings.FolderCreatedDate, itemPath, out errorMessage), System.Globalization.CultureInfo.CurrentCulture);
}
else
{
errorMessage = Resources.Messages.CreatedDateAttributeUnsupported();
}
if (string.IsNullOrEmpty(errorMessage))
{
createdDate = attributeDate;
// A parsed value of unspecified kind is treated as local time by ToUniversalTime, so
// UniversalValue is the attribute time shifted by the machine's UTC offset.
createdDateUtc = attributeDate.ToUniversalTime();
}
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Column:
createdDate = System.DateTime.MinValue;
if (itemProperties != null && itemProperties.Count > 0)
{
if (itemProperties.ContainsKey(MigrationSettings.MetadataSettings.FolderCreatedDate.ToLower()))
{
columnValue = itemProperties[MigrationSettings.MetadataSettings.FolderCreatedDate.ToLower()].ToString();
}
else
{
// A missing column substitutes the current time as text and sets an error, and that text still
// goes through the parse below. Example: with a blank date format and no alternate, the result
// holds the parsed current time plus a warning naming today's date.
columnValue = System.DateTime.Now.ToString();
errorMessage = Resources.Messages.ColumnNotFoundPrefix() + MigrationSettings.MetadataSettings.FolderCreatedDate + Resources.Messages.ColumnNotFoundSuffix();
}
// The exact pattern is PasswordText, the pattern separator and ConnectionString joined together.
// Only when that whole string trims to empty does parsing use the current culture. Otherwise
// ParseExact with the invariant culture must match the pattern exactly.
string dateFormat = PasswordText + Resources.Messages.DateTimePatternSeparator() + ConnectionString;
bool isEmptyValue = columnValue == null || string.IsNullOrEmpty(columnValue.Trim());
if (!isEmptyValue)
{
try
{
if (dateFormat.Trim() == "")
{
createdDate = System.DateTime.Parse(columnValue, System.Globalization.CultureInfo.CurrentCulture);
}
else
{
createdDate = System.DateTime.ParseExact(columnValue, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
}
}
catch (System.Exception ex)
{
// A parse failure replaces any earlier message, including a missing-column message, and resets the
// date to MinValue.
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DateParseColumnText() + MigrationSettings.MetadataSettings.FolderCreatedDate + Resources.Messages.DateParseValueText() + columnValue + Resources.Messages.DateParseErrorSuffix();
createdDate = System.DateTime.MinValue;
}
}
else
{
// A blank or whitespace value counts as an error, so it goes through the alternate handling below.
errorMessage = Resources.Messages.CreatedDateEmpty();
}
}
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Constant_Settings:
createdDate = System.DateTime.MinValue;
try
{
// The configured constant is parsed with the current culture. Text that culture cannot read ends
// in the catch with MinValue and a constant-date error.
createdDate = System.DateTime.Parse(MigrationSettings.MetadataSettings.FolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
}
catch (System.Exception ex)
{
createdDate = System.DateTime.MinValue;
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DateParseValueText() + MigrationSettings.MetadataSettings.FolderCreatedDate + Resources.Messages.ConstantDateErrorSuffix();
}
break;
}
// The message is logged first, then the alternate date is tried. A parsed alternate clears the
// error and becomes a warning; an unparseable one leaves an error and MinValue. With no alternate
// set, the date already held is kept and the warning names today's short date.
if (!string.IsNullOrEmpty(errorMessage))
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.CreatedDateContext(), errorMessage);
if (!string.IsNullOrEmpty(MigrationSettings.MetadataSettings.AlternateFolderCreatedDate))
{
createdDate = System.DateTime.MinValue;
try
{
// Alternates are always parsed with the current culture, never with the column's exact pattern.
createdDate = System.DateTime.Parse(MigrationSettings.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
errorMessage = string.Empty;
}
catch (System.Exception ex)
{
createdDate = System.DateTime.MinValue;
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DateParseColumnText() + MigrationSettings.MetadataSettings.AlternateFolderCreatedDate + Resources.Messages.DateParseErrorSuffix();
}
if (string.IsNullOrEmpty(errorMessage))
{
errorMessage = Resources.Messages.AlternateAppliedPrefix() + MigrationSettings.MetadataSettings.AlternateFolderCreatedDate + Resources.Messages.CreatedDateAlternateSuffix();
isAlternateApplied = true;
}
}
else
{
isAlternateApplied = true;
errorMessage = Resources.Messages.AlternateAppliedPrefix() + System.DateTime.Now.ToShortDateString() + Resources.Messages.CreatedDateAlternateSuffix();
}
}
// An applied alternate or default is only a warning. Anything else becomes an error prefixed by
// the created-date caption through CombinePath.
if (!string.IsNullOrEmpty(errorMessage))
{
if (isAlternateApplied)
{
result.WarningDescription = errorMessage;
}
else
{
result.ErrorDescription = CombinePath(Resources.Messages.CreatedDateCaption(), errorMessage);
}
}
}
}
else
{
result.ErrorDescription = CombinePath(Resources.Messages.CreatedDateCaption(), errorMessage);
}
}
}
catch (System.Exception ex)
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.CreatedDateContext(), ex.Message);
}
result.Value = createdDate;
result.UniversalValue = createdDateUtc;
return result;
}
/// <summary>
/// Resolves the folder modified date in the same way as GetCreatedDate, with an added Rule option.
/// The same starting value of DateTime.Now, the suffix check, the exact-pattern column parsing and
/// the alternate handling apply. UniversalValue is set only on the attribute path.
/// </summary>
private MetadataResult GetModifiedDate(System.Collections.Generic.Dictionary<string, object> properties, FieldSet fieldSet, DocumentSource documentSource, string sourcePath)
{
bool isAlternateApplied = false;
string errorMessage = string.Empty;
System.DateTime modifiedDate = System.DateTime.Now;
System.DateTime modifiedDateUtc = System.DateTime.MinValue;
MetadataResult result = null;
System.Collections.Generic.Dictionary<string, object> itemProperties = null;
string itemPath = string.Empty;
try
{
result = new MetadataResult();
itemProperties = properties;
itemPath = sourcePath;
result.Name = Resources.Messages.ModifiedDateLabel();
if (MigrationSettings != null)
{
errorMessage = BuildDateMetadataSuffix(false, false);
if (string.IsNullOrEmpty(errorMessage))
{
if (MigrationSettings.MetadataSettings.ImportFolderModifiedDate)
{
System.DateTime attributeDate;
string columnValue = string.Empty;
switch (MigrationSettings.MetadataSettings.FolderModifiedDateOptions)
{
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.None:
modifiedDate = System.DateTime.MinValue;
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Constant:
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Script:
attributeDate = System.DateTime.MinValue;
if (TaskType != Resources.Messages.RemoteTaskType())
{
// As with the created date, the attribute text is parsed before the message is checked. A Parse
// exception goes to the outer catch, which leaves Value at DateTime.Now.
attributeDate = System.DateTime.Parse(GetDirectoryAttribute(MigrationSettings.MetadataSettings.FolderModifiedDate, itemPath, out errorMessage), System.Globalization.CultureInfo.CurrentCulture);
}
else
{
errorMessage = Resources.Messages.ModifiedDateAttributeUnsupported();
}
if (errorMessage == string.Empty)
{
modifiedDate = attributeDate;
modifiedDateUtc = attributeDate.ToUniversalTime();
}
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Column:
modifiedDate = System.DateTime.MinValue;
string dateFormat;
bool isEmptyValue;
if (itemProperties != null && itemProperties.Count > 0)
{
if (itemProperties.ContainsKey(MigrationSettings.MetadataSettings.FolderModifiedDate.ToLower()))
{
columnValue = itemProperties[MigrationSettings.MetadataSettings.FolderModifiedDate.ToLower()].ToString();
}
else
{
columnValue = System.DateTime.Now.ToString();
errorMessage = Resources.Messages.ColumnNotFoundPrefix() + MigrationSettings.MetadataSettings.FolderModifiedDate + Resources.Messages.ColumnNotFoundSuffix();
}
// Same exact-pattern rule as the created date: the current culture is used only when the joined
// pattern trims to empty.
dateFormat = PasswordText + Resources.Messages.DateTimePatternSeparator() + ConnectionString;
isEmptyValue = string.IsNullOrEmpty(columnValue.Trim());
if (!isEmptyValue)
{
try
{
if (dateFormat.Trim() == "")
{
modifiedDate = System.DateTime.Parse(columnValue, System.Globalization.CultureInfo.CurrentCulture);
}
else
{
modifiedDate = System.DateTime.ParseExact(columnValue, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
}
}
catch (System.Exception ex)
{
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DateParseColumnText() + MigrationSettings.MetadataSettings.FolderModifiedDate + Resources.Messages.DateParseValueText() + columnValue + Resources.Messages.DateParseErrorSuffix();
modifiedDate = System.DateTime.MinValue;
}
}
else
{
errorMessage = Resources.Messages.ModifiedDateEmpty();
}
}
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Constant_Settings:
try
{
// This branch does not reset the date first. A successful parse replaces the starting
// DateTime.Now, and a failure sets MinValue in the catch.
modifiedDate = System.DateTime.Parse(MigrationSettings.MetadataSettings.FolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
}
catch (System.Exception ex)
{
modifiedDate = System.DateTime.MinValue;
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DetailSeparator() + MigrationSettings.MetadataSettings.FolderModifiedDate + Resources.Messages.DateParseErrorSuffix();
}
break;
case Pelvera.DocKIT.Controls.MetadataSystemDateUpdateOptions.Rule:
string ruleValue = string.Empty;
// The rule's output is parsed even when the rule reported an error. A parse failure overwrites
// that message. A successful parse keeps the rule's message, so the alternate handling still runs.
ruleValue = ApplyRenameRule(MigrationSettings.MetadataSettings.FolderModifiedDate, itemProperties, itemPath, out errorMessage);
try
{
modifiedDate = System.DateTime.Parse(ruleValue, System.Globalization.CultureInfo.CurrentCulture);
}
catch (System.Exception ex)
{
modifiedDate = System.DateTime.MinValue;
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DetailSeparator() + MigrationSettings.MetadataSettings.FolderModifiedDate + Resources.Messages.DateParseErrorSuffix();
}
break;
}
// Same fallback sequence as the created date: log, try the alternate with the current culture,
// then warn when an alternate or today's date was applied, or otherwise report a captioned error.
if (!string.IsNullOrEmpty(errorMessage))
{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ModifiedDateContext(), errorMessage);
if (!string.IsNullOrEmpty(MigrationSettings.MetadataSettings.AlternateFolderModifiedDate))
{
modifiedDate = System.DateTime.MinValue;
try
{
modifiedDate = System.DateTime.Parse(MigrationSettings.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
errorMessage = string.Empty;
}
catch (System.Exception ex)
{
modifiedDate = System.DateTime.MinValue;
errorMessage = Resources.Messages.DateParseErrorPrefix() + ex.Message + Resources.Messages.DateParseColumnText() + MigrationSettings.MetadataSettings.AlternateFolderModifiedDate + Resources.Messages.DateParseErrorSuffix();
}
if (string.IsNullOrEmpty(errorMessage))
{
errorMessage = Resources.Messages.AlternateAppliedPrefix() + MigrationSettings.MetadataSettings.AlternateFolderModifiedDate + Resources.Messages.ModifiedDateAlternateSuffix();
isAlternateApplied = true;
}
}
else
{
isAlternateApplied = true;
errorMessage = Resources.Messages.AlternateAppliedPrefix() + System.DateTime.Now.ToShortDateString() + Resources.Messages.ModifiedDateAlternateSuffix();
}
}
if (!string.IsNullOrEmpty(errorMessage))
{
if (isAlternateApplied)
{
result.WarningDescription = errorMessage;
}
else
{
result.ErrorDescription = CombinePath(Resources.Messages.ModifiedDateCaption(), errorMessage);
}
}
}
}
else
{
result.ErrorDescription = CombinePath(Resources.Messages.ModifiedDateCaption(), errorMessage);
}
}
}
catch (System.Exception ex)
{
// The exception is logged and the date reached so far is returned; a throw before any branch
// assigns leaves DateTime.Now.
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogCategory(), Resources.Messages.ModifiedDateErrorContext(), ex.Message);
}
// UniversalValue is filled only on the attribute path; every other path returns MinValue there.
result.Value = modifiedDate;
result.UniversalValue = modifiedDateUtc;
return result;
}
}
}
