using System;
using System.Text;
using System.Linq;
using System.Security.Permissions;
using System.Collections.Specialized;
using System.Globalization;
using System.Windows.Forms;

using Pelvera.Common.Logging;
using Pelvera.Common.Diagnostics;
using Pelvera.Common.Collections;

using static Pelvera.Windows.Application.Logging.ErrorLog;

using Pelvera.DMS;

using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ListDocumentManagement.MetadataColumn;
using Pelvera.SharePoint.Remoting.ListDocumentManagement.ListItemAttachment;
using Pelvera.SharePoint.Remoting.ListDocumentManagement.SharePointListViewService;
using Pelvera.SharePoint.Remoting.ListDocumentManagement.SharePointUserProfileService;

using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ConfigurationManagement;
using File = Pelvera.SharePoint.Remoting.SPFile;
using Folder = Pelvera.SharePoint.Remoting.SPFolder;
using Item = Pelvera.SharePoint.Remoting.SPListItem;
using Field = Pelvera.SharePoint.Remoting.SPField;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    #region TaskRunnerCore

    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region string SetMetadataValue(File file, Field field, string metadataValue, out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)

        /// <summary>
        /// Sets one field on a destination file and returns a message for the caller's report, with
        /// the compiled value coming back through compiledMetadataValue. metadataFrom says where
        /// metadataValue came from. SharePoint values are passed through as already resolved for
        /// user fields and have percentages scaled. LookUp values get a Local date kind instead of
        /// Utc.
        /// </summary>
        private string SetMetadataValue(File file, Field field, string metadataValue,
                                                          out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)
        {
            // actionString is filled by CompileValue, or built by hand for user fields, and is the
            // text this overload finally writes to the file.
            string actionString = string.Empty;
            string functionMessage = string.Empty;
            // Cleared first so the caller sees an empty compiled value when a branch or an
            // exception leaves it unset.
            compiledMetadataValue = string.Empty;

            try
            {

                // Lookup fields are handed entirely to SetMetadataValueForBDC, and this method
                // does nothing further with them: none of the default, date or exclusion handling
                // below runs.
                if (field.Type == Constants.MetadataColumn.LookUp)
                {
                    functionMessage = this.SetMetadataValueForBDC(file, field, metadataValue, out compiledMetadataValue);
                }
                else if (field.Type == Constants.MetadataColumn.TaxonomyFieldTypeMulti |
                        field.Type == Constants.MetadataColumn.TaxonomyFieldType)
                {
                    // Single and multi taxonomy fields likewise go wholly to
                    // SetMetadataValueForTaxonomy, skipping every later step here.
                    functionMessage = this.SetMetadataValueForTaxonomy(file, field, metadataValue, out compiledMetadataValue);
                }
                else
                {
                    if (field.Type == Constants.MetadataColumn.User)
                    {
                        
                        // A user value read from SharePoint is used as it stands. A value from any
                        // other source is resolved through GetAudienceCompiledValue, and a
                        // non-empty message from it gets a closing full stop so it reads as a
                        // sentence in the joined report.
                        if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.SharePoint)
                        {
                            compiledMetadataValue = metadataValue;
                        }
                        else
                        {                            
                            functionMessage = this.GetAudienceCompiledValue(metadataValue, out compiledMetadataValue);
                            if (!string.IsNullOrEmpty(functionMessage))
                            {
                                functionMessage += Constants.FullStop;
                            }
                        }
                        // For user fields the action string is the assigning prefix plus the
                        // compiled value. It is written at the end unless the field is one of the
                        // excluded ones.
                        actionString = Constants.AssigningMetadata + compiledMetadataValue;
                    }
                    else
                    {
                        // Set only when the value was taken from _defaultMetadataCollection, and
                        // that is what triggers the extra default-value normalization further
                        // down.
                        bool isDefaultApplied = false;

                        // A default is looked for only when the value is empty and the field is
                        // either marked RemoveDefault or listed as required by the destination
                        // content type. For example, an empty required field with an entry in
                        // _defaultMetadataCollection takes that entry and sets isDefaultApplied.
                        // Without an entry, a non-empty field.DefaultValue is used instead, but
                        // isDefaultApplied stays false and the default block below is skipped.
                        if (metadataValue == string.Empty)
                        {
                            if (field.RemoveDefault || (this._destinationContentType != null && this._destinationContentType.RequiredFieldCollection.Contains(field.InternalName)))
                            {
                                if (this._defaultMetadataCollection != null && this._defaultMetadataCollection.ContainsKey(field.InternalName))
                                {
                                    isDefaultApplied = true;
                                    metadataValue = this._defaultMetadataCollection[field.InternalName];
                                }
                                else if (field.DefaultValue != string.Empty)
                                {
                                    metadataValue = field.DefaultValue;
                                }
                                // No default was found, so the field is marked not required and
                                // its id is recorded in _requiredFieldHandler before the empty
                                // value is compiled. The miss is logged with the file's leaf name
                                // and the field's display name.
                                if (string.IsNullOrEmpty(metadataValue))
                                {
                                    field.Required = false;
                                    this._requiredFieldHandler.Add(field.Id.ToString());
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssigningDefaultValue, Constants.NotAbleAssignDefaultValue,
                                        new object[] { Constants.SourceFileUrl, file.LeafName, field.DisplayName });
                                }
                            }
                        }
                        // Only values read from SharePoint are scaled. A percent field's value is
                        // parsed with the invariant culture and multiplied by 100, so "0.25"
                        // becomes "25". Text that does not parse is left as it was, and the check
                        // is on IsPercentType alone, whatever the field type.
                        if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.SharePoint)
                        {
                            //if the field is a percentage type , then set the % value as a % number rather than a decimal number
                            if (field.IsPercentType)
                            {
                                if (!string.IsNullOrEmpty(metadataValue))
                                {
                                    double percentageValue = 0;
                                    if (double.TryParse(metadataValue, NumberStyles.Any, CultureInfo.InvariantCulture, out percentageValue))
                                    {
                                        percentageValue *= 100;
                                        metadataValue = percentageValue.ToString(CultureInfo.InvariantCulture);
                                    }
                                }
                            }
                        }
                        // Extra normalization runs only for values taken from
                        // _defaultMetadataCollection. An error here is logged with the value
                        // reached so far, and compilation still goes ahead with that value.
                        if (isDefaultApplied)
                        {
                            try
                            {
                                switch (field.Type)
                                {
                                    case Constants.MetadataColumn.UserMulti:
                                        file.RegisterUserField(field.InternalName);
                                        break;
                                    case Constants.MetadataColumn.DateTime:
                                    case Constants.MetadataColumn.Date:
                                    case Constants.MetadataColumn.BDateTime:
                                        if (metadataValue != string.Empty)
                                        {
                                            // The local-machine-date marker stored as a default is
                                            // turned into an empty value instead of being parsed
                                            // as a date.
                                            if (metadataValue.Equals(Constants.LocalMachineDate, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                metadataValue = string.Empty;
                                            }
                                            else
                                            {
                                                // A default date is parsed with the destination
                                                // list's locale and rewritten in that culture's
                                                // general pattern. The date switch below then parses
                                                // the result again, this time with the source list's
                                                // locale.
                                                CultureInfo ci = new CultureInfo(file.ParentList.ListTemplateLocale, false);
                                                DateTime dateVariable = StringUtility.ParseDateUsingCulture(metadataValue, ci);
                                                metadataValue = dateVariable.ToString(ci.DateTimeFormat);
                                            }
                                        }
                                        break;
                                    case Constants.MetadataColumn.CurrentUser:
                                        // A current-user default takes the source web's current
                                        // user as the field's default user.
                                        field.DefaultUser = this._sourceWeb.CurrentUser(null);
                                        break;
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssigningDefaultValue, Constants.NotAbleAssignDefaultValue,
                                        new object[] { Constants.DefaultValueAssignError, ex.Message, metadataValue });
                            }
                        }

                        // This switch runs for every compiled field, whether or not a default was
                        // applied. UserMulti fields are registered with the file by internal name.
                        // Date values are parsed with the source list's locale and, on success,
                        // rewritten in the invariant general pattern: with a de-DE source,
                        // "05.01.2020 14:30" becomes "01/05/2020 14:30:00". Text that fails to
                        // parse, including an empty value, passes on unchanged.
                        switch (field.Type)
                        {
                            case Constants.MetadataColumn.UserMulti:
                                file.RegisterUserField(field.InternalName);
                                break;
                            case Constants.MetadataColumn.DateTime:
                            case Constants.MetadataColumn.Date:
                            case Constants.MetadataColumn.BDateTime:
                                {
                                    DateTime tempDateVariable = DateTime.Now;
                                    if (DateTime.TryParse(metadataValue, new CultureInfo(this._sourceList.ListTemplateLocale), DateTimeStyles.None, out tempDateVariable))
                                    {
                                        metadataValue = tempDateVariable.ToString(CultureInfo.InvariantCulture.DateTimeFormat);
                                    }
                                }
                                break;

                        }

                        // For the editor field, the value is split on Constants.TwoDot and the
                        // second piece is taken as an id. The value becomes the file's leaf name,
                        // the hyphen separator and that id; with fewer than two pieces the id is
                        // empty, leaving only the leaf name and the separator.
                        if (string.Equals(field.InternalName, Constants.EditorFieldInternalName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            string[] tempvalue = metadataValue.Split(new string[] { Constants.TwoDot }, StringSplitOptions.RemoveEmptyEntries);
                            string id = string.Empty;

                            try
                            {
                                if (tempvalue.Length > 1)
                                {
                                    id = (tempvalue[1]);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssigningMetadataText, Constants.ErrorIndividualWhileAssigning, new object[] { "While check Editor Id", ex.Message });
                            }

                            metadataValue = file.LeafName + Constants.HyphenSeparator + id;
                        }

                        if (string.Equals(field.InternalName, Constants.MetadataColumn.FileRef, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // For FileRef, the source web's URL inside the path is replaced with
                            // the destination file's web URL. The replace is case-sensitive, so a
                            // differently cased URL is left as it is.
                            metadataValue = metadataValue.Replace(this._sourceList.ParentWeb.Url, file.ParentWeb.Url);
                        }

                        // CompileValue fills both compiledMetadataValue and actionString by
                        // reference and returns any message. The action string, not the compiled
                        // value, is what this overload writes.
                        functionMessage = field.CompileValue(metadataValue, ref compiledMetadataValue, ref actionString, false);

                    }

                    // This switch also runs for user fields, which skip the branch above. Date
                    // columns are tagged Local when the value came from a lookup source and Utc
                    // otherwise, so the write interprets the invariant date string accordingly.
                    switch (field.Type)
                    {
                        case Constants.MetadataColumn.UserMulti:
                            file.RegisterUserField(field.InternalName);
                            break;
                        case Constants.MetadataColumn.DateTime:
                        case Constants.MetadataColumn.Date:
                        case Constants.MetadataColumn.BDateTime:
                            if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.LookUp)
                            {
                                file.SetDateTimeKind(field.InternalName, DateTimeKind.Local);
                            }
                            else
                            {
                                file.SetDateTimeKind(field.InternalName, DateTimeKind.Utc);
                            }
                            break;
                    }

                    bool shouldUpdateFile = true;
                    // Created-by, editor and leaf-name fields are kept unwritten unless the task
                    // retains document ids.
                    if (string.Equals(field.InternalName, Constants.CreatedByInternalName, StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.InternalName, Constants.EditorFieldInternalName, StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(field.InternalName, Constants.MetadataColumn.UrlLeafName, StringComparison.InvariantCultureIgnoreCase))//bug id:51752 
                    {
                        if (!this._taskSettings.ListOption.RetainDocumentId)
                        {
                            shouldUpdateFile = false;
                        }
                    }
                    //bug id : 50365 - ID field 
                    if (!string.Equals(field.Type, Constants.ID, StringComparison.InvariantCultureIgnoreCase) && shouldUpdateFile)
                    {
                        file.SetFieldValue(field.InternalName, actionString);
                    }

                }

            }
            catch (Exception ex)
            {
                // The exception text becomes the returned message and is logged, so the caller's
                // loop carries on with the next field.
                functionMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssigningMetadataText, Constants.ErrorIndividualWhileAssigning, ex.Message);
            }

            return functionMessage;
        }

        #endregion string SetMetadataValue(File file, Field field, string metadataValue, out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)

        #region string SetMetadataValue(Folder folder, Field field, string metadataValue, out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)

        /// <summary>
        /// Folder counterpart of the File overload, with the same lookup, taxonomy and user
        /// dispatch. It has no default-value, editor or FileRef handling. Percent scaling applies
        /// only to Number fields, and the date kind is tagged inside the date case. The final write
        /// depends on the destination list's checkout type.
        /// </summary>
        private string SetMetadataValue(Folder folder, Field field, string metadataValue,
                                                         out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)
        {
            string actionString = string.Empty;
            string functionMessage = String.Empty;
            compiledMetadataValue = string.Empty;

            try
            {

                if (field.Type == Constants.MetadataColumn.LookUp)
                {
                    functionMessage = this.SetMetadataValueForBDC(folder, field, metadataValue, out compiledMetadataValue);
                }
                else if (field.Type == Constants.MetadataColumn.TaxonomyFieldTypeMulti |
                        field.Type == Constants.MetadataColumn.TaxonomyFieldType)
                {
                    functionMessage = this.SetMetadataValueForTaxonomy(folder, field, metadataValue, out compiledMetadataValue);
                }
                else
                {
                    if (field.Type == Constants.MetadataColumn.User)
                    {
                        if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.SharePoint)
                        {
                            compiledMetadataValue = metadataValue;
                        }
                        else
                        {
                            functionMessage = this.GetAudienceCompiledValue(metadataValue, out compiledMetadataValue);
                            if (!string.IsNullOrEmpty(functionMessage))
                            {
                                functionMessage += Constants.FullStop;
                            }
                        }
                        actionString = Constants.AssigningMetadata + compiledMetadataValue;
                    }
                    else
                    {
                        // Only fields that go through CompileValue reach this switch. User fields
                        // keep the action string built above.
                        switch (field.Type)
                        {
                            case Constants.MetadataColumn.UserMulti:
                                folder.RegisterUserField(field.InternalName);
                                break;
                            case Constants.MetadataColumn.DateTime:
                            case Constants.MetadataColumn.Date:
                            case Constants.MetadataColumn.BDateTime:
                            {
                                DateTime tempDateVariable = DateTime.Now;
                                // Same normalization as for files: the value is parsed with the
                                // source locale, output uses the invariant general pattern, and
                                // the value is unchanged when parsing fails. Lookup-sourced dates
                                // are then tagged Local and all others Utc.
                                if (DateTime.TryParse(metadataValue, new CultureInfo(this._sourceList.ListTemplateLocale), DateTimeStyles.None, out tempDateVariable))
                                {
                                    metadataValue = tempDateVariable.ToString(CultureInfo.InvariantCulture.DateTimeFormat);
                                }
                                if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.LookUp)
                                {
                                    folder.SetDateTimeKind(field.InternalName, DateTimeKind.Local);
                                }
                                else
                                {
                                    folder.SetDateTimeKind(field.InternalName, DateTimeKind.Utc);
                                }
                            }
                                break;
                            // SharePoint values of percent-style Number fields are scaled by 100
                            // with invariant parsing, so "0.5" becomes "50"; unparseable or empty
                            // text is left alone.
                            case Constants.MetadataColumn.Number:
                                //if the field is a percentage type , then set the % value as a % number rather than a decimal number
                                if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.SharePoint)
                                {
                                    if (field.IsPercentType)
                                    {
                                        if (!string.IsNullOrEmpty(metadataValue))
                                        {
                                            double percentageValue = 0;
                                            if (double.TryParse(metadataValue, NumberStyles.Any, CultureInfo.InvariantCulture, out percentageValue))
                                            {
                                                percentageValue *= 100;
                                                metadataValue = percentageValue.ToString(CultureInfo.InvariantCulture);
                                            }
                                        }
                                    }
                                }
                                break;
                        }
                        functionMessage = field.CompileValue(metadataValue, ref compiledMetadataValue, ref actionString, false);
                    }
                    // ID-type, created-by, editor and leaf-name fields are never written to
                    // folders, whatever the task settings. For the other fields, a destination
                    // CheckoutType of 1 writes the action string and any other value writes the
                    // compiled value.
                    if (!string.Equals(field.Type, Constants.ID, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(field.InternalName, Constants.CreatedByInternalName, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(field.InternalName, Constants.EditorFieldInternalName, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(field.InternalName, Constants.MetadataColumn.UrlLeafName, StringComparison.InvariantCultureIgnoreCase) && //bug id:51752
                        this._destinationList.CheckoutType == 1)
                    {
                        folder.SetFieldValue(field.InternalName, actionString);
                    }
                    else if (!string.Equals(field.Type, Constants.ID, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(field.InternalName, Constants.CreatedByInternalName, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(field.InternalName, Constants.EditorFieldInternalName, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.Equals(field.InternalName, Constants.MetadataColumn.UrlLeafName, StringComparison.InvariantCultureIgnoreCase) && //bug id:51752
                        this._destinationList.CheckoutType != 1)
                    {
                        folder.SetFieldValue(field.InternalName, compiledMetadataValue);
                    }
                }

            }
            catch (Exception ex)
            {
                // The exception text is returned and logged under the folder-specific error key.
                functionMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssigningMetadataText, Constants.ErrorFolderWhileAssigning, ex.Message);
            }

            return functionMessage;

        }

        #endregion string SetMetadataValue(Folder folder, Field field, string metadataValue, out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)

        #region string SetMetadataValue(Item item, Field field, string metadataValue, out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)

        /// <summary>
        /// List-item counterpart. It sets _doesItemContainsBDCField for lookup fields and handles
        /// DateTime fields, but not Date or BDateTime, on a separate logged path. It drops messages
        /// from read-only or hidden fields, skips RelatedItem fields, and writes the compiled value
        /// rather than the action string.
        /// </summary>
        private string SetMetadataValue(Item item, Field field, string metadataValue,
                                                         out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)
        {
            string actionString = string.Empty;
            string functionMessage = String.Empty;
            bool shouldUpdateFile = true;
            compiledMetadataValue = string.Empty;

            try
            {

                if (field.Type == Constants.MetadataColumn.LookUp)
                {
                    // Records on the runner that this item has at least one lookup field. The flag
                    // is only set here, never cleared.
                    this._doesItemContainsBDCField = true;
                    functionMessage = this.SetMetadataValueForBDC(item, field, metadataValue, out compiledMetadataValue);
                }
                else if (field.Type == Constants.MetadataColumn.TaxonomyFieldTypeMulti |
                         field.Type == Constants.MetadataColumn.TaxonomyFieldType)
                {
                    functionMessage = this.SetMetadataValueForTaxonomy(item, field, metadataValue, out compiledMetadataValue);
                }
                else
                {
                    if (field.Type == Constants.MetadataColumn.User)
                    {
                        if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.SharePoint)
                        {
                            compiledMetadataValue = metadataValue;
                        }
                        else
                        {
                            functionMessage = this.GetAudienceCompiledValue(metadataValue, out compiledMetadataValue);
                            if (!string.IsNullOrEmpty(functionMessage))
                            {
                                functionMessage += Constants.FullStop;
                            }
                        }
                        actionString = Constants.AssigningMetadata + compiledMetadataValue;
                    }
                    else if (field.Type == Constants.MetadataColumn.DateTime)
                    {
                        // The incoming value is logged before and after normalization, keyed by
                        // the item URL, so date problems can be traced per item. An empty DateTime
                        // value is never compiled, so compiledMetadataValue stays empty, and that
                        // empty value is still written below.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MetadataIssueIn, Constants.UnableToCall,
                            new object[] { item.Url, field.Type, field.DisplayName, metadataValue });
                        if (!string.IsNullOrEmpty(metadataValue))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MetadataIssueIn, Constants.SetDateOnQuery,
                                new object[] { item.Url, field.Type, field.DisplayName, metadataValue });
                            // Everything from the last Constants.Space onward is dropped and the
                            // rest trimmed. A value that only ends in Constants.T is just trimmed.
                            // What remains is parsed with the source list's locale and rewritten
                            // in invariant form, as in the other overloads.
                            if (metadataValue.Contains(Constants.Space) || metadataValue.EndsWith(Constants.T))
                            {
                                if (metadataValue.Contains(Constants.Space))
                                {
                                    metadataValue = metadataValue.Substring(0, metadataValue.LastIndexOf(Constants.Space));
                                }
                                metadataValue = metadataValue.Trim();
                            }
                            DateTime tempDateVariable = DateTime.Now;
                            if (DateTime.TryParse(metadataValue, new CultureInfo(this._sourceList.ListTemplateLocale), DateTimeStyles.None, out tempDateVariable))
                            {
                                metadataValue = tempDateVariable.ToString(CultureInfo.InvariantCulture.DateTimeFormat);
                            }
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MetadataIssueIn, Constants.SetDateOnQuerySuccessfully,
                                new object[] { item.Url, field.Type, field.DisplayName, metadataValue });
                            functionMessage = field.CompileValue(metadataValue, ref compiledMetadataValue, ref actionString, false);
                        }
                    }
                    else if (field.Type == Constants.MetadataColumn.CurrentUser)
                    {
                        // The source web's current user becomes the field's default user before
                        // the value is compiled.
                        field.DefaultUser = this._sourceWeb.CurrentUser(null);
                        functionMessage = field.CompileValue(metadataValue, ref compiledMetadataValue, ref actionString, false);
                    }
                    else
                    {
                        // Percent scaling here is limited to Number fields read from SharePoint,
                        // so "0.1" becomes "10".
                        if (field.Type == Constants.MetadataColumn.Number)
                        {
                            if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.SharePoint)
                            {
                                //if the field is a percentage type , then set the % value as a % number rather than a decimal number
                                if (field.IsPercentType)
                                {
                                    if (!string.IsNullOrEmpty(metadataValue))
                                    {
                                        double percentageValue = 0;
                                        if (double.TryParse(metadataValue, NumberStyles.Any, CultureInfo.InvariantCulture, out percentageValue))
                                        {
                                            percentageValue *= 100;
                                            metadataValue = percentageValue.ToString(CultureInfo.InvariantCulture);
                                        }
                                    }
                                }
                            }
                        }
                        functionMessage = field.CompileValue(metadataValue, ref compiledMetadataValue, ref actionString, false);
                    }

                    // Messages from read-only or hidden fields are cleared so they never reach the
                    // report, but the value is still written below unless the field is excluded.
                    if (field.IsReadOnly || field.IsHidden)
                    {
                        functionMessage = string.Empty;
                    }

                    if (shouldUpdateFile)
                    {
                        // RelatedItem fields are neither tagged nor written. All other fields get
                        // the same UserMulti registration and date-kind tagging as in the other
                        // overloads.
                        if (!string.Equals(field.Type, Constants.RelatedItem, StringComparison.InvariantCultureIgnoreCase))
                        {
                            switch (field.Type)
                            {
                                case Constants.MetadataColumn.UserMulti:
                                    item.RegisterUserField(field.InternalName);
                                    break;
                                case Constants.MetadataColumn.DateTime:
                                case Constants.MetadataColumn.Date:
                                case Constants.MetadataColumn.BDateTime:
                                    if (metadataFrom == TaskRunnerCore.AssignMetadataFrom.LookUp)
                                    {
                                        item.SetDateTimeKind(field.InternalName, DateTimeKind.Local);
                                    }
                                    else
                                    {
                                        item.SetDateTimeKind(field.InternalName, DateTimeKind.Utc);
                                    }
                                    break;
                            }
                            //bug id : 50365 - ID field 
                            if (!string.Equals(field.Type, Constants.ID, StringComparison.InvariantCultureIgnoreCase) && !string.Equals(field.InternalName, Constants.CreatedByInternalName, StringComparison.InvariantCultureIgnoreCase) &&
                                !string.Equals(field.InternalName, Constants.EditorFieldInternalName, StringComparison.InvariantCultureIgnoreCase) && !string.Equals(field.InternalName, Constants.MetadataColumn.UrlLeafName, StringComparison.InvariantCultureIgnoreCase))//bug id :51752 
                            {
                                // ID-type, created-by, editor and leaf-name fields are never
                                // written to items. Every other field receives the compiled value,
                                // which is empty when nothing was compiled.
                                item.SetFieldValue(field, compiledMetadataValue);
                            }
                        }
                    }
                    // On a web other than the root, a LinkFilename field sets the item's
                    // FileLeafRef to _folderTitle and copies that title into _fileName. This
                    // happens after the general write, even for read-only or hidden fields.
                    if ((!field.ParentWeb.IsRootWeb) && (field.InternalName == Constants.LinkFilename))
                    {                        
                        item.SetFieldValue(Constants.FileLeafRef, this._folderTitle);
                        this._fileName = this._folderTitle;
                    }
                }

            }
            catch (Exception ex)
            {
                // As in the other overloads, the message is returned and logged.
                // compiledMetadataValue keeps whatever had been assigned before the failure.
                functionMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssigningMetadataText, Constants.ErrorItemWhileAssigning, ex.Message);
            }

            return functionMessage;
        }

        #endregion string SetMetadataValue(Item item, Field field, string metadataValue, out string compiledMetadataValue, TaskRunnerCore.AssignMetadataFrom metadataFrom)

        #region string SetColumnValues(File file, ref bool MandatoryFieldValueError)

        /// <summary>
        /// Applies each exportable source column to a destination file and returns the joined
        /// non-empty messages from SetMetadataValue. It returns an empty string when there are no
        /// messages, when column export is set to DoNotExport, or when an exception escapes.
        /// </summary>
        private string SetColumnValues(File file, ref bool mandatoryFieldValueError)
        {
            StringBuilder sb = new StringBuilder();

            try
            {
                if (this._taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.DoNotExport)
                {
                    CultureInfo ci = new CultureInfo(this._sourceList.ListTemplateLocale, false);

                    // While the loop runs, the destination list uses invariant short-date and
                    // long-time patterns. Together these make up the invariant general pattern
                    // that SetMetadataValue writes dates in. The finally block puts back the
                    // lookup settings' formats.
                    this._destinationList.DateFormat = CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern;
                    this._destinationList.TimeFormat = CultureInfo.InvariantCulture.DateTimeFormat.LongTimePattern;

                    // Each cached source column is fetched by its field key. A field whose
                    // internal name matches one of the cached TaxHTFields, compared without case,
                    // is skipped entirely.
                    foreach (Field field in this._listCache.SourceLibraryMetadataColumns.Keys)
                    {
                        LibraryMetadataColumn colum = this._listCache.SourceLibraryMetadataColumns[field];
                        bool ishtcoumn = false;

                        foreach (Field htField in this._listCache.TaxHTFields)
                        {
                            if (string.Equals(htField.InternalName, field.InternalName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                ishtcoumn = true;
                                break;
                            }
                        }

                        if (!ishtcoumn)
                        {
                            // Only columns accepted by CheckMetadataColumnExistence are processed.
                            // The column record is then replaced with the entry in
                            // _copylibraryMetadataTable under the field's internal name, and that
                            // entry supplies the value.
                            if (field != null && this.CheckMetadataColumnExistence(colum, field))
                            {
                                string compiledUserValue = string.Empty;
                                string compiledString = string.Empty;
                                string userValue = string.Empty;
                                string errorAction = string.Empty;
                                string metadataValue = string.Empty;

                                colum = this._copylibraryMetadataTable[field.InternalName];

                                #region Date and Time Format mismatch between source and destination when migrating DateTimeCalculatedColumn (text output)

                                // A null column value leaves metadataValue empty. On servers of
                                // the SharePoint 2010 family or older the value goes through
                                // FormatCalculatedValue; newer servers pass the raw text.
                                if (colum.ColumnValue != null)
                                {
                                    if (this._sourceList.ParentWeb.Context.ServerVersion.Family <= SPVersionFamily.SharePoint2010)
                                    {
                                        metadataValue = field.FormatCalculatedValue(colum.ColumnValue.ToString());
                                    }
                                    else
                                    {
                                        metadataValue = colum.ColumnValue.ToString();
                                    }
                                }
                                #endregion Date and Time Format mismatch between source and destination when migrating DateTimeCalculatedColumn (text output)

                                // Lookup and custom user values are repaired first. Any note the
                                // repair leaves in errorAction is appended to the message returned
                                // for this column.
                                if (string.Equals(field.Type, Constants.MetadataColumn.Lookup, StringComparison.InvariantCultureIgnoreCase) ||
                                    string.Equals(field.Type, Constants.MetadataColumn.UserCustom, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    metadataValue = FetchRepairedUserValue(metadataValue, field, ref errorAction);
                                }

                                // When a destination content type is set, the content type column
                                // takes that type's name instead of the source value.
                                if (string.Equals(field.DisplayName, Constants.ContentType, StringComparison.InvariantCultureIgnoreCase) && this._destinationContentType != null)
                                {
                                    metadataValue = this._destinationContentType.Name;
                                }

                                // Values here are always marked as coming from SharePoint, which
                                // turns on user pass-through, percent scaling and Utc date kinds.
                                // metadataValue is passed by value, so the choice handling below
                                // still sees the text from before SetMetadataValue rewrote it.
                                compiledString = this.SetMetadataValue(file, field, metadataValue, out compiledUserValue, TaskRunnerCore.AssignMetadataFrom.SharePoint);

                                compiledString = AppendActionString(compiledString, errorAction);

                                // Choice values missing from the cached choice list for this field
                                // are added, trimmed and compared without case. For example, with
                                // a cached list of "Red", the value "red" adds nothing and " Blue
                                // " adds "Blue". A failure here is only logged, and the column's
                                // message is still collected.
                                if (field.Type == Constants.MetadataColumn.Choice || field.Type == Constants.MetadataColumn.MultiChoice)
                                {
                                    try
                                    {
                                        if (this._listCache.ChoiceFields.ContainsKey(field))
                                        {
                                            StringCollection fieldChoices = this._listCache.ChoiceFields[field];
                                            string[] metadataValues = null;
                                            // Values wrapped in ChoiceMark have the marks replaced
                                            // by the multi-value separator and are split by
                                            // RpcText. Other MultiChoice values split on NewLine,
                                            // dropping empty pieces, and a plain Choice value
                                            // counts as one entry.
                                            if (metadataValue.StartsWith(Constants.MetadataColumn.ChoiceMark) && metadataValue.EndsWith(Constants.MetadataColumn.ChoiceMark))
                                            {
                                                metadataValue = metadataValue.Replace(Constants.MetadataColumn.ChoiceMark, Constants.MultiValueSeparator).Trim();
                                                metadataValues = RpcText.SplitRpcMultiValueString(metadataValue);
                                            }
                                            else if (field.Type == Constants.MetadataColumn.MultiChoice)
                                            {
                                                metadataValues = metadataValue.Split(new string[] { Constants.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                                            }
                                            else
                                            {
                                                metadataValues = new string[] { metadataValue };
                                            }
                                            foreach (string metadata in metadataValues)
                                            {
                                                if (!string.IsNullOrEmpty(metadata.Trim()) && !ContainsCaseInSensitive(fieldChoices, metadata))
                                                {
                                                    fieldChoices.Add(metadata.Trim());
                                                }
                                            }
                                            metadataValues = null;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ListItemExists, Constants.ChoiceConstructionFail, ex.Message);
                                    }
                                }

                                // When column mapping settings exist and the field produced a
                                // message, AssignAlternateValue may report a mapped value, and
                                // that value then replaces the message.
                                if (compiledString != string.Empty && this._columnMappingSettings != null)
                                {
                                    bool valueMapped = false;
                                    string alternateValue = string.Empty;

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ListItemExists, Constants.AlternateValueControl);
                                    alternateValue = AssignAlternateValue(file, RemoteObjectType.File, field, field.DisplayName, out valueMapped);

                                    if (valueMapped)
                                    {
                                        compiledString = alternateValue;
                                    }
                                }
                                // Messages are separated by a blank line. Two messages A and B
                                // give A, an empty line, then B, each line ended with the
                                // environment's newline.
                                if (compiledString != string.Empty)
                                {
                                    if (sb.Length != 0)
                                    {
                                        sb.AppendLine();
                                    }

                                    sb.AppendLine(compiledString);
                                }
                            }
                        }
                    }
                }

                if (sb.Length == 0)
                {
                    return string.Empty;
                }

                return sb.ToString();
            }
            catch (Exception ex)
            {
                // A failure is logged and falls through to return an empty string, discarding
                // messages gathered so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ListItemExists, Constants.SetColumnValueFailed, ex.Message);
            }
            finally
            {
                // Runs on every exit, including the DoNotExport path. Date format, time format and
                // user-id query type are all reset from the task's lookup settings.
                this._destinationList.DateFormat = this._taskSettings.Lookup.DateFormat;
                this._destinationList.TimeFormat = this._taskSettings.Lookup.TimeFormat;
                this._destinationList.UserIdQueryType = this._taskSettings.Lookup.MetadataUserIDQueryType;
            }

            return string.Empty;
        }

        #endregion
    }

    #endregion TaskRunnerCore
}
