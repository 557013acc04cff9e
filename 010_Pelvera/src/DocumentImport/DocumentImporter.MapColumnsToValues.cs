/*
 * Builds metadata for one SharePointItem from facts about the source file rather than from a data
 * row. For each registered mapping column that is a metadata-only field and appears in
 * currentcolumns, it finds the column's custom-property mapping and derives a raw value: the
 * modified or created date, an Office author, or a directory owner. It runs that value through
 * item.MapFieldValue, and may swap it for the mapping's default, a mapped user or a
 * domain-qualified account, re-running MapFieldValue each time. Returned texts and empty-field
 * warnings are joined into the result, and isinconsistent is set when a required field stays
 * empty. It reads members such as sourcemodifieddate, sourcecreateddate, currentsourcefilepath,
 * currentcolumns and settingsinstance, which must describe the current file before the call, and
 * overwrites mappingavailable.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using System.Text;
using System.Web.Services.Protocols;
using DSOFile;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.SP2010;
using Pelvera.SharePoint.Remoting.SP2013;
using Pelvera.SharePoint.Remoting.SP2016;

using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting.Utilities;
using Pelvera.SharePoint.Remoting.Helpers;
using Pelvera.SharePoint.Remoting.Security;
using Pelvera.SharePoint.Remoting;
using Logging;
using BdcFields;
using Evaluation;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Returns the collected texts, or an empty string when nothing was collected. A failure
        /// inside one column is logged and only that column is skipped; a failure outside the loop
        /// discards everything and returns empty.
        /// </summary>
        private string MapColumnsToValues(SharePointItem item, out bool isinconsistent)
        {
            // Collects each nonempty MapFieldValue result followed by ErrorSemiColon, plus
            // empty-field warnings; its length alone decides whether an empty string is returned.
            StringBuilder errorstr = new StringBuilder();
            isinconsistent = false;
            // Each call to ReadOfficeDocumentProperty or GetDirectoryOwner overwrites this, so
            // only the last such result is appended after all columns are done.
            string compareTotalExpression = string.Empty;
            string source = string.Empty;
            // Declared outside the column loop and reset for each column, so a column with no
            // custom-property mapping of its own has no mapping.
            MappingColumns mpcol = null;
            try
            {
                BdcField field = null;
                foreach (DataColumn DataColumn in ColumnRegistry.GetDocumentMappingColumnVsFieldInfo.Keys)
                {
                    try
                    {
                        field = null;
                        mpcol = null;
                        // The lookup sits inside the per-column try, so a missing key only skips
                        // this column.
                        field = ColumnRegistry.GetDocumentMappingColumnVsFieldInfo[DataColumn];

                        // Columns with no field, whose field is not metadata-only, or that are
                        // absent from currentcolumns produce no output at all.
                        if (field == null || !ColumnRegistry.GetNetDocumentsMetadataOnlyFields.Contains(field) || !currentcolumns.Contains(DataColumn))
                            continue;

                        bool valuefetched = false;
                        string valueinrow = string.Empty;
                        try
                        {
                            // The first mapping whose type is the custom-property keyword and
                            // whose Destination equals the column name (case-insensitive) is used;
                            // the break at the end of the match stops the scan.
                            foreach (MappingColumns mapcolumn in ImportSettings.ColumnMapping.Columns)
                            {
                                if (string.Equals(mapcolumn.type, ConstantsUtility.NetDocumentCustomPropertyKeyword, StringComparison.InvariantCultureIgnoreCase) &&
                                    string.Equals(mapcolumn.Destination, DataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mpcol = mapcolumn;
                                    // The Source is reduced to a bare keyword by removing the
                                    // column-type keyword and the square-bracket text, then
                                    // trimming, so only the keyword itself reaches the switch.
                                    source = mapcolumn.Source.Replace(ConstantsUtility.NetDocumentsColumnTypeKeyword, "");
                                    source = source.Trim().Replace(ConstantsUtility.SquareBracket, "");

                                    switch (source.Trim())
                                    {
                                        // Both dates are converted to UTC and formatted with
                                        // DateTime.ToString, so the text follows the current
                                        // culture's date format.
                                        case ConstantsUtility.LastModifiedDateKeyword:
                                            DateTime localdate = DateTime.Now;
                                            localdate = sourcemodifieddate.ToUniversalTime();
                                            valueinrow = localdate.ToString();
                                            break;
                                        case ConstantsUtility.CreatedDateKeyword:
                                            DateTime createdlocaldate = DateTime.Now;
                                            createdlocaldate = sourcecreateddate.ToUniversalTime();
                                            valueinrow = createdlocaldate.ToString();
                                            break;
                                        case ConstantsUtility.OleAuthorKeyword:
                                            string creatorname = string.Empty;
                                            // The author comes back through the ref argument; the
                                            // method's return value goes to
                                            // compareTotalExpression, not to the field.
                                            compareTotalExpression = ReadOfficeDocumentProperty(currentsourcefilepath, source.Trim(), ref creatorname);
                                            valueinrow = creatorname.ToString();
                                            break;
                                        case ConstantsUtility.CreatedByKeyword:
                                            string lastModifiedoBy = string.Empty;
                                            // Same pattern: the owner of currentsourcefilepath
                                            // arrives through the ref argument and the return
                                            // value is kept for the final output.
                                            compareTotalExpression = GetDirectoryOwner(currentsourcefilepath, ref lastModifiedoBy);
                                            valueinrow = lastModifiedoBy.ToString();
                                            break;
                                        // An unknown keyword leaves valueinrow empty, which later
                                        // lets the default value be applied.
                                        default:
                                            break;
                                    }
                                    break;

                                }
                            }
                            // Set even when no mapping matched, so such a column still reaches
                            // MapFieldValue with an empty value.
                            valuefetched = true;
                        }
                        catch (Exception ex1)
                        {
                            valuefetched = false;
                            // A failure while reading the source value is logged with the column
                            // name, and the column is skipped.
                            LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogfailedToProcessPropertyFileRowMulCompExp, ex1.Message, DataColumn.ColumnName);
                        }
                        if (!valuefetched)
                            continue;

                        string originalvalue = string.Empty;
                        // The result is treated as a message: nonempty text is later appended to
                        // the output. originalvalue feeds the empty-field checks below.
                        string validatedvalue = item.MapFieldValue(field, valueinrow, out originalvalue);

                        // The default is tried when MapFieldValue returned text or the raw value
                        // is empty. It also needs a mapping for this column, a global DefaultType
                        // of Always or IfNotFound, and a DefaultValue other than
                        // CompleteExpression. Example: raw value empty, DefaultType IfNotFound,
                        // DefaultValue "X": valueinrow becomes "X" and MapFieldValue runs again.
                        if (!string.IsNullOrEmpty(validatedvalue) || string.IsNullOrEmpty(valueinrow))
                        {
                            if (mpcol != null)
                            {
                                if (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.Always || ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.IfNotFound)
                                {
                                    if (!string.Equals(mpcol.DefaultValue, ConstantsUtility.CompleteExpression, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        valueinrow = mpcol.DefaultValue;
                                        validatedvalue = item.MapFieldValue(field, valueinrow, out originalvalue);
                                    }
                                }
                            }

                        }

                        if (!string.IsNullOrEmpty(validatedvalue) || string.IsNullOrEmpty(valueinrow))
                        {
                            // The user-mapping file is loaded again for every column that passes
                            // this gate and kept in the shared mappingavailable field, which the
                            // domain step below overwrites.
                            mappingavailable = PermissionsMappingSettings.GetPermissionsMappingDetails(AppConfig2.NtfsOptions.UserMappingFilePath, true, false);
                            if (mappingavailable != null && !string.IsNullOrEmpty(valueinrow))
                            {
                                List<MappingUsers> userlist = mappingavailable.PermissionsMapping.UsersList;
                                string username = string.Empty;
                                foreach (MappingUsers user in userlist)
                                {
                                    // The first user whose Source equals the raw value
                                    // (case-insensitive) supplies Destination. valueinrow itself
                                    // is left unchanged, so the domain step still works from the
                                    // raw value.
                                    if (string.Equals(user.Source, valueinrow, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        username = user.Destination;
                                        validatedvalue = item.MapFieldValue(field, username, out originalvalue);
                                        break;
                                    }
                                }
                            }

                        }

                        //user and mutiuser conversation by settings
                        if (field.Kind == ConstantsUtility.NetDocumentUserType || field.Kind == ConstantsUtility.NetDocumentMultipleUserType)
                        {
                            // Only user and multi-user fields reach the domain step, behind the
                            // same message-or-empty gate; the domain-mapping file replaces
                            // mappingavailable.
                            if (!string.IsNullOrEmpty(validatedvalue) || string.IsNullOrEmpty(valueinrow))
                            {
                                mappingavailable = PermissionsMappingSettings.GetPermissionsMappingDetails(AppConfig2.NtfsOptions.DomainMappingFilePath, false, true);
                                if (mappingavailable != null && !string.IsNullOrEmpty(valueinrow))
                                {
                                    List<MappingDomains> domainlist = mappingavailable.PermissionsMapping.DomainsList;
                                    string domainuser = string.Empty;
                                    new DomainContext();
                                    // DomainHelper splits the raw account into login and identity.
                                    // The login is compared, trimmed and case-insensitive, with
                                    // each comma-separated entry of a domain item's Source.
                                    string login = DomainHelper.GetLoginFromAccount(valueinrow);
                                    string identity = DomainHelper.GetIdentityFromAccount(valueinrow);
                                    foreach (MappingDomains domainitem in domainlist)
                                    {
                                        string[] values = domainitem.Source.Split(',');
                                        foreach (string value in values)
                                        {
                                            if (string.Equals(value.Trim(), login.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // A Destination containing a dot gives identity,
                                                // comma separator, Destination; otherwise
                                                // Destination, the double-backslash keyword,
                                                // identity. The break leaves only the inner loop, so
                                                // a later domain item that also matches calls
                                                // MapFieldValue again and its result is kept.
                                                if (domainitem.Destination.Contains('.'))
                                                {
                                                    domainuser = identity + ConstantsUtility.CommaSeparator + domainitem.Destination;
                                                }
                                                else
                                                {
                                                    domainuser = domainitem.Destination + ConstantsUtility.DoubleBackSlashSpecialCharacterKeyword + identity;
                                                }
                                                validatedvalue = item.MapFieldValue(field, domainuser, out originalvalue);
                                                break;
                                            }
                                        }

                                    }
                                }
                            }
                        }

                        bool iswarninginput = false;
                        // Without settingsinstance every field is checked for emptiness; with it,
                        // only fields whose name is in FileTypesWithOptionsList.
                        if (settingsinstance == null)
                        {
                            iswarninginput = true;
                        }
                        else
                        {
                            iswarninginput = settingsinstance.FileTypesWithOptionsList.Contains(field.Name);
                        }
                        switch (field.Kind)
                        {
                            case ConstantsUtility.NetDocumentMultipleStringType:
                            case ConstantsUtility.NetDocumentMultipleLookupType:
                                // The raw value is split with SplitStringWithQuotes when wrapped
                                // in the double-quote text, otherwise on semicolons. Example:
                                // "a;b" gives "a" and "b". For each part that TryMatchValue does
                                // not match, its trimmed out value is added to the shared
                                // collection, so the collection grows across items.
                                if (ColumnRegistry.MultiValueDictionary.ContainsKey(field))
                                {
                                    StringCollection spsmuiitems = ColumnRegistry.MultiValueDictionary[field];
                                    string[] splitnetdocsmultiuservalues = null;
                                    if (valueinrow.StartsWith(ConstantsUtility.DoubleQuoteKeyword) && valueinrow.EndsWith(ConstantsUtility.DoubleQuoteKeyword))
                                    {
                                        splitnetdocsmultiuservalues = ListValueSplitter.FieldNameEncoder.SplitStringWithQuotes(valueinrow);
                                    }
                                    else
                                    {
                                        splitnetdocsmultiuservalues = valueinrow.Split(';');
                                    }

                                    foreach (string value in splitnetdocsmultiuservalues)
                                    {
                                        string usertouse = string.Empty;

                                        if (!BdcField.TryMatchValue(spsmuiitems, value, out usertouse))
                                        {
                                            spsmuiitems.Add(usertouse.Trim());
                                        }
                                    }
                                    splitnetdocsmultiuservalues = null;

                                    if (iswarninginput)
                                    {
                                        bool isiterationrequireded = false;
                                        // Without settingsinstance the field's IsEnabled decides;
                                        // with it the check always applies. The warning is raised
                                        // only for a top-level field (empty ParentName) whose
                                        // originalvalue is empty after removing double quotes and
                                        // trimming.
                                        isiterationrequireded = settingsinstance == null ? field.IsEnabled : true;

                                        if (isiterationrequireded && String.Equals(field.ParentName, string.Empty, StringComparison.Ordinal) && String.Equals(originalvalue.Replace(ConstantsUtility.DoubleQuoteKeyword, "").Trim(), string.Empty, StringComparison.Ordinal))
                                        {
                                            isinconsistent = true;
                                            errorstr.Append(ConstantsUtility.ExceptionOpenSemiColon + field.Title + ConstantsUtility.WarningNetDocumentsMetadataValueNullOrEmpty);
                                        }
                                    }
                                }
                                break;
                            case ConstantsUtility.NetDocumentStringType:
                            case ConstantsUtility.NetDocumentNoteType:
                            case ConstantsUtility.NetDocumentNumberType:
                            case ConstantsUtility.NetDocumentDateType:
                            case ConstantsUtility.NetDocumentBooleanType:
                            case ConstantsUtility.NetDocumentMultipleUserType:
                            case ConstantsUtility.NetDocumentUserType:
                            case ConstantsUtility.NetDocumentChoiceType:
                                // These kinds get no emptiness warning here; their problems show
                                // only through the MapFieldValue text below.
                                break;
                            default:
                                // Other kinds follow the same rule, but compare originalvalue
                                // exactly, without removing quotes or trimming.
                                if (iswarninginput)
                                {
                                    bool inputiswarning = settingsinstance == null ? field.IsEnabled : true;
                                    if (inputiswarning && String.Equals(field.ParentName, string.Empty, StringComparison.Ordinal) && String.Equals(originalvalue, string.Empty, StringComparison.Ordinal))
                                    {
                                        isinconsistent = true;
                                        errorstr.Append(ConstantsUtility.ExceptionOpenSemiColon + field.Title + ConstantsUtility.WarningNetDocumentsMetadataValueNullOrEmpty);
                                    }
                                }
                                break;
                        }

                        // A nonempty MapFieldValue text is appended. A required, top-level field
                        // with empty originalvalue also marks the item inconsistent, without
                        // adding a second warning.
                        if (validatedvalue != string.Empty)
                        {
                            errorstr.Append(validatedvalue + ConstantsUtility.ErrorSemiColon);

                            if (iswarninginput)
                            {
                                bool inputiswarning = settingsinstance == null ? field.IsEnabled : true;
                                if (inputiswarning && String.Equals(field.ParentName, string.Empty, StringComparison.Ordinal) && String.Equals(originalvalue, string.Empty, StringComparison.Ordinal))
                                {
                                    isinconsistent = true;
                                }
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        // Any other failure for this column is logged, and the loop continues with
                        // what errorstr already holds.
                        LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogfailedToProcessPropertyFileRowMulCompExpParsingError, ex.Message);
                    }
                }

                // Added once, after every column has been processed.
                if (!string.IsNullOrEmpty(compareTotalExpression))
                {
                    errorstr.Append(compareTotalExpression);
                }

                if (errorstr.Length == 0)
                    return string.Empty;
                else
                    return errorstr.ToString();
            }
            catch (Exception ex)
            {
                // Collected text is discarded, but isinconsistent keeps any value already set.
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogFailedToProcessPropertyFile, ex.Message);
                return string.Empty;
            }
        }
    }
}
