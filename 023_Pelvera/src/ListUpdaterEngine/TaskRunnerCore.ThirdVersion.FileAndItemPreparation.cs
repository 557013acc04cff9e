/*
 * Prepares one document or one list item for import by building its metadata and then deciding
 * whether the item may continue. PrepareFile and PrepareListItem run the same fixed sequence. They
 * record the start time and destination, note whether the target exists, call ApplyMetadata and
 * collect empty required fields. Then they evaluate the metadata rule, and either write a failure
 * or skip result and return false, or return true. ApplyMetadata takes rows for the key from ik
 * and, outside the u.º() mode, copies each step's settings from dv into _taskSettings; it gathers
 * text in MetadataValidationMessage while raising ubryP and ea. HandleExistingFile and
 * HandleExistingListItem set ResultNumber and ha for targets that do or do not exist, and once ee
 * is true, later HandleExistingFile calls skip the existing-file options.
 */
using System;
using System.Data;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.AllList.Updating.Model.FileOptions;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting;
using RemoteSiteModel;
using LogAccess;

namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Builds a document's metadata in a fixed order: the source row match and lf/lg, then
        /// Hd6Am, ApplyLookupRow, jp, jq, jw with the approval switch, RNqCc, BuildMappedValues and
        /// finally jm. Each step after the Delete check runs as is in the u.º() mode. In other
        /// modes it runs only when dv is non-null, just after that step's settings are copied from
        /// dv.
        /// </summary>
        private void ApplyMetadata(DocumentRecord file, string key)
        {
            // Only rows[0] is ever read in this method, so further rows for the same key have no
            // effect here.
            DataRow[] rows = ik(key);

            // Default properties are added only to a file that already exists while ee is still
            // false, and only when the existing-file option or the checked-out-user action is
            // Overwrite. Once HandleExistingFile has set ee, this step is skipped.
            if (file.ObjectExists() && !ee)
            {
                if (_taskSettings.FileOptions.Option == ExistingFileSettingsOptions.Overwrite ||
                    _taskSettings.FileOptions.UserCheckedOutAction == CheckedOutUserOptions.Overwrite)
                {
                    file.AddDefaultProperties();
                }
            }

            // Only this branch calls CopySourceRow with the matched row. The branch below records the row
            // but skips that call.
            if (_taskType == u.ua())
            {
                if (rows != null && rows.Length != 0)
                {
                    // This method sets eb to true and fe to the first row but never resets them,
                    // so when rows is empty their values come from before the call.
                    eb = true;
                    fe = rows[0];
                    CopySourceRow(fe);
                }
                // lf and lg run in both task-type branches whether or not a row was found; for any
                // other task type neither of them runs.
                lf(createdDate, ei, eh, ew, ex, eu, y0wycZ, BP2AZ, PjDBl, listTemplateId, listBaseType, false);
                lg(file);
            }
            else if (_taskType == u.º() || _taskType == u.tz())
            {
                if (rows != null && rows.Length != 0)
                {
                    eb = true;
                    fe = rows[0];
                }
                lf(createdDate, ei, eh, ew, ex, eu, y0wycZ, BP2AZ, PjDBl, listTemplateId, listBaseType, false);
                lg(file);
            }

            // For a Delete action only the row match and lf/lg above take effect; every later
            // step, including the approval fields ff and fg, is left as it was.
            if (gc == ItemActionOptions.Delete)
            {
                return;
            }

            // In this mode the settings already in _taskSettings are used as they stand. In other modes dv's
            // settings are first copied into _taskSettings, and the step is skipped when dv is null.
            if (_taskSettings.GetTaskType() == u.º())
            {
                Hd6Am(file);
            }
            else if (dv != null)
            {
                // Only the content type option and value are copied here. Each later step copies
                // its own settings from dv just before it runs, so a step never depends on
                // settings copied for another.
                _taskSettings.Metadata.FileContentTypeOption = dv.MetadataSettings.FileContentTypeOption;
                _taskSettings.Metadata.FileContentType = dv.MetadataSettings.FileContentType;
                Hd6Am(file);
            }

            // ApplyLookupRow runs only when a source row was matched. Its result replaces MetadataValidationMessage instead
            // of appending to it, so messages gathered earlier are lost here.
            if (eb && fe != null)
            {
                MetadataValidationMessage = ApplyLookupRow(file, fe, out ea);
                // ubryP can only turn true in this method, never false, so once any step leaves a
                // non-empty message it stays set for the rest of the item.
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }

            if (_taskType == u.º())
            {
                jp(file);
            }
            else if (dv != null)
            {
                // Both dates get the same set of settings, an import flag, an option and a value,
                // copied before jp reads them from _taskSettings.
                _taskSettings.Metadata.ImportFileCreatedDate = dv.MetadataSettings.ImportFileCreatedDate;
                _taskSettings.Metadata.FileCreatedDateOptions = dv.MetadataSettings.FileCreatedDateOptions;
                _taskSettings.Metadata.FileCreatedDate = dv.MetadataSettings.FileCreatedDate;
                _taskSettings.Metadata.ImportFileModifiedDate = dv.MetadataSettings.ImportFileModifiedDate;
                _taskSettings.Metadata.FileModifiedDateOptions = dv.MetadataSettings.FileModifiedDateOptions;
                _taskSettings.Metadata.FileModifiedDate = dv.MetadataSettings.FileModifiedDate;
                jp(file);
            }

            if (_taskType == u.º())
            {
                jq(file);
            }
            else if (dv != null)
            {
                // The created-by and modified-by settings are copied as the same flag, option and
                // value sets before jq runs.
                _taskSettings.Metadata.ImportFileCreatedBy = dv.MetadataSettings.ImportFileCreatedBy;
                _taskSettings.Metadata.FileCreatedByOptions = dv.MetadataSettings.FileCreatedByOptions;
                _taskSettings.Metadata.FileCreatedBy = dv.MetadataSettings.FileCreatedBy;
                _taskSettings.Metadata.ImportFileModifiedBy = dv.MetadataSettings.ImportFileModifiedBy;
                _taskSettings.Metadata.FileModifiedByOptions = dv.MetadataSettings.FileModifiedByOptions;
                _taskSettings.Metadata.FileModifiedBy = dv.MetadataSettings.FileModifiedBy;
                jq(file);
            }

            // approvalStatusError holds the approval-status error text. It is cleared first so that only errors
            // from this pass are reported later.
            approvalStatusError = "";
            if (_taskType == u.º())
            {
                // jw(true) returns error text; an empty string lets the approval switch below run.
                approvalStatusError = jw(true);
            }
            else if (dv != null)
            {
                _taskSettings.Metadata.FileContentApprovalStatus = dv.MetadataSettings.FileContentApprovalStatus;
                _taskSettings.Metadata.FileContentApprovalStatusColumnName = dv.MetadataSettings.FileContentApprovalStatusColumnName;
                _taskSettings.Metadata.FileApproverCommentsOption = dv.MetadataSettings.FileApproverCommentsOption;
                _taskSettings.Metadata.FileContentApprovalStatusComment = dv.MetadataSettings.FileContentApprovalStatusComment;
                approvalStatusError = jw(true);
            }

            // When jw reported an error, this whole block is skipped and ff and fg keep the values
            // they held before, while approvalStatusError carries the error forward.
            if (approvalStatusError == "")
            {
                switch (_taskSettings.Metadata.FileContentApprovalStatus)
                {
                    // Default always sets ff to Pending and clears fg, and the comment switch
                    // below is not entered for it.
                    case ContentApprovalStatusOptions.Default:
                        approvalStatusError = "";
                        ff = SPContentApprovalStatusType.Pending;
                        fg = "";
                        break;
                    case ContentApprovalStatusOptions.MapFromColumn:
                        // With MapFromColumn and no matched rows, nothing is assigned:
                        // approvalStatusError stays empty and ff and fg keep their earlier values.
                        // With a row, js receives the column's text. When the column is absent, an
                        // error naming the column is built instead. No assignment to ff appears in
                        // this case.
                        if (rows != null && rows.Length != 0)
                        {
                            if (rows[0].Table.Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusColumnName))
                            {
                                approvalStatusError = js(rows[0][_taskSettings.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
                            }
                            else
                            {
                                approvalStatusError = string.Concat(u.aaq(), _taskSettings.Metadata.FileContentApprovalStatusColumnName, u.aar());
                            }
                            fg = "";
                        }
                        break;
                    default:
                        approvalStatusError = "";
                        // Any other option is cast straight to SPContentApprovalStatusType, so the
                        // option's numeric values must line up with that enum's values.
                        ff = (SPContentApprovalStatusType)_taskSettings.Metadata.FileContentApprovalStatus;
                        fg = "";
                        break;
                }

                // The comment switch runs for every status except Default, including MapFromColumn
                // after js or the missing-column branch has set an error.
                if (_taskSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.Default)
                {
                    switch (_taskSettings.Metadata.FileApproverCommentsOption)
                    {
                        case ApproverCommentOptions.None:
                            fg = "";
                            break;
                        case ApproverCommentOptions.MapFromColumn:
                            // Here FileContentApprovalStatusComment serves as a column name. If
                            // there is no row or no such column, fg keeps the value set above,
                            // which is empty unless MapFromColumn found no rows.
                            if (rows != null && rows.Length != 0 && rows[0].Table.Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusComment))
                            {
                                fg = rows[0][_taskSettings.Metadata.FileContentApprovalStatusComment].ToString();
                            }
                            break;
                        default:
                            // For any other comment option, jx receives the stored comment text
                            // and its result becomes fg.
                            fg = jx(_taskSettings.Metadata.FileContentApprovalStatusComment, true);
                            break;
                    }
                }
            }

            if (_taskType == u.º())
            {
                RNqCc(file);
            }
            else if (dv != null)
            {
                // The check-in settings are copied into FileOptions, not Metadata, before RNqCc
                // runs.
                _taskSettings.FileOptions.DefaultCheckInCommentOption = dv.MetadataSettings.CheckInCommentOption;
                _taskSettings.FileOptions.CheckInComments = dv.MetadataSettings.CheckInComments;
                RNqCc(file);
            }

            // The mapping is scanned twice, once per column type, and each scan stops at its first
            // match. With dv null both flags stay false and neither column step runs.
            bool hasMappedColumns = false;
            if (dv != null)
            {
                foreach (MappingColumns column in dv.ColumnMapping.Columns)
                {
                    // The type match ignores case. Finding one column of this type is enough to
                    // run BuildMappedValues over the whole mapping.
                    if (string.Equals(column.type, u.acr(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        hasMappedColumns = true;
                        break;
                    }
                }
            }

            if (hasMappedColumns)
            {
                // sourceRow stays null when no row matched, so BuildMappedValues must accept a null row. The
                // result is appended, unlike the ApplyLookupRow result above.
                DataRow sourceRow = null;
                if (eb && fe != null)
                {
                    sourceRow = rows[0];
                }
                MetadataValidationMessage += BuildMappedValues(file, sourceRow, out ea);
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }

            bool hasLookupColumns = false;
            if (dv != null)
            {
                foreach (MappingColumns column in dv.ColumnMapping.Columns)
                {
                    if (string.Equals(column.type, u.acs(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        hasLookupColumns = true;
                        break;
                    }
                }
            }

            if (hasLookupColumns)
            {
                // Unlike the list-item overload, this call runs even when fe is null. Its result
                // is merged into MetadataValidationMessage, keeping messages from the earlier steps.
                MetadataValidationMessage = kp(MetadataValidationMessage, jm(file, fe, out ea));
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }
        }

        /// <summary>
        /// Mirrors the file overload for a list item, with these differences. Default properties
        /// are added whenever the item exists and ee is false, whatever the overwrite options.
        /// FillRuleRow takes the place of lg. Every step result is merged through kp. The approval
        /// block can run on SharePoint Online despite a jw error and stages status and comment on
        /// the item. BuildMappedValues receives fe rather than rows[0], and jm runs only with a
        /// matched row.
        /// </summary>
        private void ApplyMetadata(ExportItem item, string key)
        {
            // These three locals hold each step's text before kp merges it into
            // MetadataValidationMessage.
            string lookupResult = string.Empty;
            string mappedResult = string.Empty;
            string rowResult = string.Empty;
            DataRow[] rows = ik(key);

            if (item.ObjectExists() && !ee)
            {
                item.AddDefaultProperties();
            }

            if (_taskType == u.ua())
            {
                if (rows != null && rows.Length != 0)
                {
                    eb = true;
                    fe = rows[0];
                    CopySourceRow(fe);
                }
                lf(createdDate, ei, eh, ew, ex, eu, y0wycZ, BP2AZ, PjDBl, listTemplateId, listBaseType, false);
                FillRuleRow(item);
            }
            else if (_taskType == u.º() || _taskType == u.tz())
            {
                if (rows != null && rows.Length != 0)
                {
                    eb = true;
                    fe = rows[0];
                }
                lf(createdDate, ei, eh, ew, ex, eu, y0wycZ, BP2AZ, PjDBl, listTemplateId, listBaseType, false);
                FillRuleRow(item);
            }

            if (gc == ItemActionOptions.Delete)
            {
                return;
            }

            // As in the file overload, this test reads GetTaskType() from _taskSettings, while the
            // other steps compare _taskType.
            if (_taskSettings.GetTaskType() == u.º())
            {
                Hd6Am(item, false);
            }
            else if (dv != null)
            {
                _taskSettings.Metadata.FileContentTypeOption = dv.MetadataSettings.FileContentTypeOption;
                _taskSettings.Metadata.FileContentType = dv.MetadataSettings.FileContentType;
                Hd6Am(item, false);
            }

            // kp merges the new text into MetadataValidationMessage, so results from every step accumulate. Example:
            // the row step and the lookup step can both contribute to the same item's message.
            if (eb && fe != null)
            {
                rowResult = ApplyLookupRow(item, fe, out ea, false);
                MetadataValidationMessage = kp(MetadataValidationMessage, rowResult);
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }

            if (_taskType == u.º())
            {
                jp(item);
            }
            else if (dv != null)
            {
                _taskSettings.Metadata.ImportFileCreatedDate = dv.MetadataSettings.ImportFileCreatedDate;
                _taskSettings.Metadata.FileCreatedDateOptions = dv.MetadataSettings.FileCreatedDateOptions;
                _taskSettings.Metadata.FileCreatedDate = dv.MetadataSettings.FileCreatedDate;
                _taskSettings.Metadata.ImportFileModifiedDate = dv.MetadataSettings.ImportFileModifiedDate;
                _taskSettings.Metadata.FileModifiedDateOptions = dv.MetadataSettings.FileModifiedDateOptions;
                _taskSettings.Metadata.FileModifiedDate = dv.MetadataSettings.FileModifiedDate;
                jp(item);
            }

            if (_taskType == u.º())
            {
                jq(item);
            }
            else if (dv != null)
            {
                _taskSettings.Metadata.ImportFileCreatedBy = dv.MetadataSettings.ImportFileCreatedBy;
                _taskSettings.Metadata.FileCreatedByOptions = dv.MetadataSettings.FileCreatedByOptions;
                _taskSettings.Metadata.FileCreatedBy = dv.MetadataSettings.FileCreatedBy;
                _taskSettings.Metadata.ImportFileModifiedBy = dv.MetadataSettings.ImportFileModifiedBy;
                _taskSettings.Metadata.FileModifiedByOptions = dv.MetadataSettings.FileModifiedByOptions;
                _taskSettings.Metadata.FileModifiedBy = dv.MetadataSettings.FileModifiedBy;
                jq(item);
            }

            approvalStatusError = "";
            if (_taskType == u.º())
            {
                approvalStatusError = jw(true);
            }
            else if (dv != null)
            {
                _taskSettings.Metadata.FileContentApprovalStatus = dv.MetadataSettings.FileContentApprovalStatus;
                _taskSettings.Metadata.FileContentApprovalStatusColumnName = dv.MetadataSettings.FileContentApprovalStatusColumnName;
                _taskSettings.Metadata.FileApproverCommentsOption = dv.MetadataSettings.FileApproverCommentsOption;
                _taskSettings.Metadata.FileContentApprovalStatusComment = dv.MetadataSettings.FileContentApprovalStatusComment;
                // Here jw runs after dv's approval settings are copied into _taskSettings, as in the file
                // overload.
                approvalStatusError = jw(true);
            }

            // isOnline compares the server family of the item's web with SharePointOnline and is
            // used only in the condition below.
            bool isOnline = item.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePointOnline;
            // Example: jw returns a non-empty error, the server is Online and dv is set. The
            // switch still runs. For Default or a plain status it overwrites approvalStatusError
            // with an empty string and so clears the error, while MapFromColumn with a row may
            // replace it with js's result.
            if (approvalStatusError == "" || (isOnline && dv != null))
            {
                switch (_taskSettings.Metadata.FileContentApprovalStatus)
                {
                    case ContentApprovalStatusOptions.Default:
                        approvalStatusError = "";
                        ff = SPContentApprovalStatusType.Pending;
                        fg = "";
                        break;
                    case ContentApprovalStatusOptions.MapFromColumn:
                        if (rows != null && rows.Length != 0)
                        {
                            if (rows[0].Table.Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusColumnName))
                            {
                                approvalStatusError = js(rows[0][_taskSettings.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
                            }
                            else
                            {
                                approvalStatusError = string.Concat(u.aaq(), _taskSettings.Metadata.FileContentApprovalStatusColumnName, u.aar());
                            }
                            fg = "";
                        }
                        break;
                    default:
                        approvalStatusError = "";
                        ff = (SPContentApprovalStatusType)_taskSettings.Metadata.FileContentApprovalStatus;
                        fg = "";
                        break;
                }

                if (_taskSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.Default)
                {
                    switch (_taskSettings.Metadata.FileApproverCommentsOption)
                    {
                        case ApproverCommentOptions.None:
                            fg = "";
                            break;
                        case ApproverCommentOptions.MapFromColumn:
                            if (rows != null && rows.Length != 0 && rows[0].Table.Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusComment))
                            {
                                fg = rows[0][_taskSettings.Metadata.FileContentApprovalStatusComment].ToString();
                            }
                            break;
                        default:
                            fg = jx(_taskSettings.Metadata.FileContentApprovalStatusComment, true);
                            break;
                    }
                }

                // Status and comment are staged only when the web's __n3bb7b983834f2523ff7a01f9
                // check is true and the status is not Default. ff is staged by its enum name
                // through ToString, and fg may still be empty.
                if (item.GetWeb().__n3bb7b983834f2523ff7a01f9() && _taskSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.Default)
                {
                    item.StageMetadataValue(u.τ(), ff.ToString());
                    item.StageMetadataValue(u.μ(), fg);
                }
            }

            bool hasMappedColumns = false;
            if (dv != null)
            {
                foreach (MappingColumns column in dv.ColumnMapping.Columns)
                {
                    if (string.Equals(column.type, u.acr(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        hasMappedColumns = true;
                        break;
                    }
                }
            }

            if (hasMappedColumns)
            {
                // fe may be null when no row matched. BuildMappedValues receives it as it is.
                mappedResult = BuildMappedValues(item, fe, out ea, false);
                MetadataValidationMessage = kp(MetadataValidationMessage, mappedResult);
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }

            bool hasLookupColumns = false;
            if (dv != null)
            {
                foreach (MappingColumns column in dv.ColumnMapping.Columns)
                {
                    if (string.Equals(column.type, u.acs(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        hasLookupColumns = true;
                        break;
                    }
                }
            }

            // Lookup columns are processed only with a matched row, so jm never receives a null fe
            // here.
            if (hasLookupColumns && eb && fe != null)
            {
                lookupResult = jm(item, fe, out ea, false);
                MetadataValidationMessage = kp(MetadataValidationMessage, lookupResult);
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }
        }

        /// <summary>
        /// Appends a notice for each required destination field that is left empty, and sets ea
        /// when any such field is found.
        /// </summary>
        private void ReportEmptyRequiredFields(ExportItem item)
        {
            // Example: a non-empty message that does not end in u.acn() gets u.aco() appended, and
            // an empty message stays empty. This runs before the fw check, so the separator is
            // added even when no field is reported.
            if (MetadataValidationMessage != string.Empty && !MetadataValidationMessage.EndsWith(u.acn()))
            {
                MetadataValidationMessage += u.aco();
            }

            if (fw == null)
            {
                return;
            }

            try
            {
                foreach (RemoteListField field in _destinationList.GetListFields())
                {
                    // A field counts only if it passes q4CKF, is in fw's set, has an empty GetDefaultValue
                    // value, is not already mapped in _listCache.awf, and is empty on the item. All of
                    // these conditions must hold.
                    if (field != null && field.q4CKF() &&
                        fw.FieldNames.Contains(field.GetInternalName()) &&
                        field.GetDefaultValue() == string.Empty &&
                        !_listCache.awf.ContainsValue(field) &&
                        item != null &&
                        IsFieldValueEmpty(item, field.GetInternalName()))
                    {
                        // ea stays true once a field qualifies. Each field then adds u.acn() when
                        // the message needs a separator, followed by u.zh(), its display name and
                        // u.amt().
                        ea = true;
                        if (MetadataValidationMessage != string.Empty && !MetadataValidationMessage.EndsWith(u.acn()))
                        {
                            MetadataValidationMessage += u.acn();
                        }
                        MetadataValidationMessage = string.Concat(MetadataValidationMessage, u.zh(), field.GetDisplayName(), u.amt());
                        ubryP = ubryP || MetadataValidationMessage != string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception ends the scan: fields handled before it keep their text, later
                // fields go unchecked, and the error is only logged, not added to the item's
                // message.
                PSEsA logger = ErrorLogAccess.GetErrorLogWriter();
                logger.WriteToLog(u.ui(), u.aoy(), new object[] { u.amv(), ex.Message });
            }
        }

        /// <summary>
        /// Returns true when the property lookup gives null or text that is empty. Any exception
        /// also yields true, so a field whose value cannot be read counts as empty and is then
        /// reported as missing by ReportEmptyRequiredFields.
        /// </summary>
        private bool IsFieldValueEmpty(ExportItem item, string fieldName)
        {
            bool isEmpty = true;
            try
            {
                isEmpty = item.GetListItemProperties()[fieldName] == null || string.IsNullOrEmpty(item.GetListItemProperties()[fieldName].ToString());
            }
            catch (Exception ex)
            {
                isEmpty = true;
                ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.aho(), u.ams(), ex.Message);
            }
            return isEmpty;
        }

        /// <summary>
        /// Runs the per-file preparation and returns true only when the file may go on. Before both
        /// false returns, WriteItemResult and UpdateImportProcessUI have already been called.
        /// </summary>
        private bool PrepareFile(DocumentRecord file, string key, double progress)
        {
            // The start time and destination are recorded, and ih runs, before any metadata work.
            hb = DateTime.Now;
            ih();
            _actionDestination = file.GetFullUrl();
            ls(file);
            MtVniZ(file);
            // ed and hd record whether the file already exists and its version text. hd is
            // assigned only when the file exists, so otherwise it keeps its prior value.
            ed = file.ObjectExists();
            if (ed)
            {
                hd = file.GetObjectVersion().ToString();
            }
            pXiaR();
            // ApplyMetadata runs before ReportEmptyRequiredFields, which appends to the
            // MetadataValidationMessage that ApplyMetadata built.
            ApplyMetadata(file, key);
            le();
            // The empty-field check inspects the list item that GetListItems returns for the file.
            ReportEmptyRequiredFields(file.GetListItems());

            // ruleResult starts as ErrorOccurred, so when no rule is evaluated but dy ends up
            // false, the -704 branch below is taken.
            MetadataRuleValidationResult ruleResult = MetadataRuleValidationResult.ErrorOccurred;
            string ruleMessage = "";
            // dy decides whether the file proceeds. Without ge or ZISES the rule is not consulted
            // and dy is true. With either one set, umLokZ false forces dy to false.
            if (ge || ZISES)
            {
                if (umLokZ)
                {
                    ruleResult = lh(out ruleMessage);
                    if (ruleResult == MetadataRuleValidationResult.Satisfied)
                    {
                        // A satisfied rule sets dy only if the setting that matches the action
                        // imports on satisfaction. Otherwise dy keeps its prior value.
                        if ((_taskType == u.º() && gc == ItemActionOptions.Delete) ? _taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied : _taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            dy = true;
                        }
                    }
                    else if (ruleResult == MetadataRuleValidationResult.NotSatisfied)
                    {
                        // A rule that is not satisfied lets the file through only when the
                        // ImportIfRuleSatisfied setting that governs the action is false.
                        // Otherwise dy keeps its prior value, as in the satisfied case.
                        if (_taskType == u.º())
                        {
                            if (gc == ItemActionOptions.Delete)
                            {
                                if (!_taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied)
                                {
                                    dy = true;
                                }
                            }
                            else if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                            {
                                dy = true;
                            }
                        }
                        else if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            dy = true;
                        }
                    }
                    else if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        dy = false;
                    }
                }
                else
                {
                    dy = false;
                }
            }
            else
            {
                dy = true;
            }

            // DeleteAll counts as a delete when choosing the message text, although the rule
            // settings above treat only Delete as a delete.
            bool isDeleteAction = gc == ItemActionOptions.Delete || gc == ItemActionOptions.DeleteAll;
            if (!dy)
            {
                if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                {
                    // Example: ge is true and umLokZ is false. No rule runs, dy becomes false and
                    // ruleResult stays ErrorOccurred, so the status is -704 and ResultRemarks is
                    // set to fy rather than a rule message.
                    ResultNumber = -704;
                    ha = isDeleteAction ? u.aov() : u.adn();
                    ResultRemarks = umLokZ ? ruleMessage : fy;
                }
                else
                {
                    // A rule that ran and left dy false is a skip, not an error: the status is 20
                    // and hl is counted up.
                    ResultNumber = 20;
                    ha = isDeleteAction ? u.aow() : u.adp();
                    hl++;
                }
            }

            // When no source row matched but warnings were raised and ImportedMetadataTable
            // exists, the message gets a prefix. It is u.adq() if the item stops here (dy false,
            // ea or dz), and u.adr() otherwise.
            if (ubryP && !eb && ImportedMetadataTable != null)
            {
                if (!dy || ea || dz)
                {
                    MetadataValidationMessage = kp(u.adq(), MetadataValidationMessage);
                }
                else
                {
                    MetadataValidationMessage = kp(u.adr(), MetadataValidationMessage);
                }
            }

            // dz and ea each add a label to ha. ResultNumber becomes -10 only if ha is empty at
            // that point; otherwise the earlier status stays and the label is joined with u.aco().
            // Example: with dy true, an empty ha and both flags set in the u.º() mode, ha ends as
            // u.ads(), u.adt(), u.aco(), u.adv().
            if (dz)
            {
                if (ha == "")
                {
                    ResultNumber = -10;
                    ha = u.ads();
                }
                else
                {
                    ha += u.aco();
                }
                // The label differs between the u.º() or u.ua() modes and all other modes.
                ha += (_taskType == u.º() || _taskType == u.ua()) ? u.adt() : u.adu();
            }

            if (ea)
            {
                if (ha == "")
                {
                    ResultNumber = -10;
                    ha = u.ads();
                }
                else
                {
                    ha += u.aco();
                }
                ha += (_taskType == u.º() || _taskType == u.ua()) ? u.adv() : u.adw();
            }

            // Blocking warnings add their own label only when nothing else has set ha, so they
            // never replace a -704, 20 or -10 status set above.
            if (HasBlockingWarnings && ha == "")
            {
                ResultNumber = -10;
                ha = u.adx();
                ha += u.aox();
            }

            if (!dy || dz || ea || HasBlockingWarnings)
            {
                if (ubryP)
                {
                    // ft guards lw so that it runs only once while ft stays true, and only after a
                    // source row matched. lq still receives fe, which may be null when eb is
                    // false.
                    if (!ft && eb)
                    {
                        ft = true;
                        lw();
                    }
                    lq(fe, MetadataValidationMessage);
                    ResultRemarks = kp(ResultRemarks, string.Concat(u.adz(), MetadataValidationMessage));
                }
                // ec adds fd to the remarks, separated by u.aco() unless the remarks are empty or
                // already end in u.acn().
                if (ec)
                {
                    if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(u.acn()))
                    {
                        ResultRemarks += u.aco();
                    }
                    ResultRemarks = string.Concat(ResultRemarks, u.aea(), fd);
                }
                // Within this method, approvalStatusError reaches ResultRemarks only on this
                // early-exit path.
                if (approvalStatusError != "")
                {
                    ResultRemarks = kp(ResultRemarks, string.Concat(u.aeb(), approvalStatusError));
                }
                // The item's progress share is added on this path before it returns false.
                awv += progress;
                WriteItemResult();
                UpdateImportProcessUI();
                return false;
            }

            // In this mode, an empty _fileMetadataTable table skips every action except Delete and
            // DeleteAttachments, with status 20.
            if (_taskType == u.º() && gc != ItemActionOptions.Delete && gc != ItemActionOptions.DeleteAttachments &&
                _fileMetadataTable != null && _fileMetadataTable.Rows.Count <= 0)
            {
                ResultNumber = 20;
                ha = u.adx();
                ha += u.aou();
                WriteItemResult();
                UpdateImportProcessUI();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Runs the same sequence as PrepareFile for a list item. ZOFov replaces MtVniZ, the item
        /// itself is checked for empty required fields, and the delete-error, delete-skip and
        /// blocking-warning texts come from u.adm(), u.ado() and u.aot().
        /// </summary>
        private bool PrepareListItem(ExportItem item, string key, double progress)
        {
            hb = DateTime.Now;
            ih();
            _actionDestination = item.GetFullUrl();
            ls(item);
            ZOFov(item);
            ed = item.ObjectExists();
            if (ed)
            {
                hd = item.GetObjectVersion().ToString();
            }
            pXiaR();
            ApplyMetadata(item, key);
            le();
            ReportEmptyRequiredFields(item);

            MetadataRuleValidationResult ruleResult = MetadataRuleValidationResult.ErrorOccurred;
            string ruleMessage = "";
            if (ge || ZISES)
            {
                if (umLokZ)
                {
                    ruleResult = lh(out ruleMessage);
                    if (ruleResult == MetadataRuleValidationResult.Satisfied)
                    {
                        if ((_taskType == u.º() && gc == ItemActionOptions.Delete) ? _taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied : _taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            dy = true;
                        }
                    }
                    else if (ruleResult == MetadataRuleValidationResult.NotSatisfied)
                    {
                        if (_taskType == u.º())
                        {
                            if (gc == ItemActionOptions.Delete)
                            {
                                if (!_taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied)
                                {
                                    dy = true;
                                }
                            }
                            else if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                            {
                                dy = true;
                            }
                        }
                        else if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            dy = true;
                        }
                    }
                    else if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        dy = false;
                    }
                }
                else
                {
                    dy = false;
                }
            }
            else
            {
                dy = true;
            }

            bool isDeleteAction = gc == ItemActionOptions.Delete || gc == ItemActionOptions.DeleteAll;
            if (!dy)
            {
                if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                {
                    ResultNumber = -704;
                    ha = isDeleteAction ? u.adm() : u.adn();
                    ResultRemarks = umLokZ ? ruleMessage : fy;
                }
                else
                {
                    ResultNumber = 20;
                    ha = isDeleteAction ? u.ado() : u.adp();
                    hl++;
                }
            }

            if (ubryP && !eb && ImportedMetadataTable != null)
            {
                if (!dy || ea || dz)
                {
                    MetadataValidationMessage = kp(u.adq(), MetadataValidationMessage);
                }
                else
                {
                    MetadataValidationMessage = kp(u.adr(), MetadataValidationMessage);
                }
            }

            if (dz)
            {
                if (ha == "")
                {
                    ResultNumber = -10;
                    ha = u.ads();
                }
                else
                {
                    ha += u.aco();
                }
                ha += (_taskType == u.º() || _taskType == u.ua()) ? u.adt() : u.adu();
            }

            if (ea)
            {
                if (ha == "")
                {
                    ResultNumber = -10;
                    ha = u.ads();
                }
                else
                {
                    ha += u.aco();
                }
                ha += (_taskType == u.º() || _taskType == u.ua()) ? u.adv() : u.adw();
            }

            if (HasBlockingWarnings && ha == "")
            {
                ResultNumber = -10;
                ha = u.adx();
                ha += u.aot();
            }

            if (!dy || dz || ea || HasBlockingWarnings)
            {
                if (ubryP)
                {
                    if (!ft && eb)
                    {
                        ft = true;
                        lw();
                    }
                    lq(fe, MetadataValidationMessage);
                    ResultRemarks = kp(ResultRemarks, string.Concat(u.adz(), MetadataValidationMessage));
                }
                if (ec)
                {
                    if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(u.acn()))
                    {
                        ResultRemarks += u.aco();
                    }
                    ResultRemarks = string.Concat(ResultRemarks, u.aea(), fd);
                }
                if (approvalStatusError != "")
                {
                    ResultRemarks = kp(ResultRemarks, string.Concat(u.aeb(), approvalStatusError));
                }
                awv += progress;
                WriteItemResult();
                UpdateImportProcessUI();
                return false;
            }

            if (_taskType == u.º() && gc != ItemActionOptions.Delete && gc != ItemActionOptions.DeleteAttachments &&
                _fileMetadataTable != null && _fileMetadataTable.Rows.Count <= 0)
            {
                ResultNumber = 20;
                ha = u.adx();
                ha += u.aou();
                WriteItemResult();
                UpdateImportProcessUI();
                return false;
            }

            return true;
        }

        /// <summary>
        /// True when warnings were raised and the task is not set to continue with warnings. A
        /// warning alone then stops the item in PrepareFile and PrepareListItem.
        /// </summary>
        private bool HasBlockingWarnings
        {
            get
            {
                return !_taskSettings.Metadata.DoesContinueWithWarnings && ubryP;
            }
        }

        /// <summary>
        /// Decides how an existing destination file is handled, returning false only after writing
        /// a failure or skip result. The first call with ee false applies the existing-file option.
        /// Later calls only run jf when __n3a58cf484cbab43c1b6169c8 is true.
        /// </summary>
        private bool HandleExistingFile(DocumentRecord file, double progress)
        {
            // A file that does not exist gets status 1 and true, and ee is set so later calls skip
            // the option switch.
            if (!file.ObjectExists())
            {
                ee = true;
                ResultNumber = 1;
                ha = u.aoh();
                return true;
            }

            if (!ee)
            {
                ee = true;
                switch (_taskSettings.FileOptions.Option)
                {
                    case ExistingFileSettingsOptions.DontOverwrite:
                        // DontOverwrite returns true with status 2 and adds the progress share.
                        // The caller has to use ResultNumber to avoid writing the file.
                        if (file.ObjectExists())
                        {
                            ResultNumber = 2;
                            awv += progress;
                            UpdateImportProcessUI();
                            return true;
                        }
                        break;

                    case ExistingFileSettingsOptions.Overwrite:
                        {
                            string checkedOutMessage = "";
                            // checkedOutMessage is built only when __n3a58cf484cbab43c1b6169c8 is
                            // true, the file has versions and je(file) is false. It starts from
                            // the current ResultRemarks and is used only if jh then fails.
                            if (file.__n3a58cf484cbab43c1b6169c8() && file.GetVersions().Count > 0 && !je(file))
                            {
                                checkedOutMessage = string.Concat(ResultRemarks, string.Format(u.aom(), file.__n9c8149752d0f8225007932f0()));
                            }
                            if (!jh(file))
                            {
                                // ef is set only on the failure paths of this method, with status
                                // -3 here and -4 for jf failures.
                                ResultNumber = -3;
                                ha = u.aon();
                                if (checkedOutMessage != "")
                                {
                                    ResultRemarks = string.Concat(checkedOutMessage, u.aco(), ResultRemarks);
                                }
                                WriteItemResult();
                                awv += progress;
                                UpdateImportProcessUI();
                                ef = true;
                                return false;
                            }
                            // After jh succeeds the file status is reset and ed is cleared, so
                            // from here the file is no longer recorded as existing.
                            file.ResetStatus();
                            ed = false;
                            ResultNumber = 3;
                            ha = u.aoo();
                        }
                        break;

                    case ExistingFileSettingsOptions.CreateNewVersion:
                        // When __n3a58cf484cbab43c1b6169c8 is false, CreateNewVersion sets
                        // nothing, and the method returns true with ResultNumber and ha as they
                        // were before the call.
                        if (file.__n3a58cf484cbab43c1b6169c8())
                        {
                            switch (_taskSettings.FileOptions.UserCheckedOutAction)
                            {
                                // LeaveAsIs is the only non-error case in the switch that returns
                                // false; it writes status 2 and counts up hl.
                                case CheckedOutUserOptions.LeaveAsIs:
                                    if (file.ObjectExists())
                                    {
                                        ResultNumber = 2;
                                        ha = u.aop();
                                        hl++;
                                        WriteItemResult();
                                        awv += progress;
                                        UpdateImportProcessUI();
                                        return false;
                                    }
                                    break;
                                case CheckedOutUserOptions.Overwrite:
                                    ResultNumber = 3;
                                    ha = u.aoq();
                                    break;
                                case CheckedOutUserOptions.CheckIn:
                                    // CheckIn depends on jf. A false result gives -4 and returns
                                    // false; a true result resets the file status and reports
                                    // status 1.
                                    if (!jf(file))
                                    {
                                        ResultNumber = -4;
                                        ha = u.aor();
                                        WriteItemResult();
                                        awv += progress;
                                        UpdateImportProcessUI();
                                        ef = true;
                                        return false;
                                    }
                                    file.ResetStatus();
                                    ResultNumber = 1;
                                    ha = u.aos();
                                    break;
                            }
                        }
                        break;
                }
                // Every option path that did not return early ends here with true. That includes
                // DontOverwrite or LeaveAsIs when their repeated existence check returns false.
                return true;
            }

            // Once ee is true the existing-file options are ignored, and only jf runs when
            // __n3a58cf484cbab43c1b6169c8 is true, with status 1 on success.
            if (file.__n3a58cf484cbab43c1b6169c8())
            {
                if (!jf(file))
                {
                    ResultNumber = -4;
                    ha = u.aor();
                    WriteItemResult();
                    awv += progress;
                    UpdateImportProcessUI();
                    ef = true;
                    return false;
                }
                file.ResetStatus();
            }
            ResultNumber = 1;
            ha = u.aos();
            return true;
        }

        /// <summary>
        /// Handles only the missing-item case by setting ee, status 1 and ha. An item that exists
        /// leaves all three unchanged, and the method returns true in both cases.
        /// </summary>
        private bool HandleExistingListItem(ExportItem item, double progress)
        {
            if (!item.ObjectExists())
            {
                ee = true;
                ResultNumber = 1;
                ha = u.aol();
            }
            return true;
        }
    }
}
