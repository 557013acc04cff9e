/*
 * Reads Office document summary properties through the DSOFile COM component and applies them to a
 * RemoteDocument. ExtractPropertyValues opens the source file with TryOpenOleFile, falls back to
 * TryOpenOleDocument, and records the outcome in the shared WriteOLEDocumentVersionInformation
 * flag. For each name in olepropertynames it finds the name's OLE custom-property mapping, reads
 * the chosen summary property and passes it to document.ApplyFieldValue. Returned texts and
 * empty-field warnings are collected into its result. HasReadableSummaryProperties and
 * HasReadableCustomProperties probe whether a property set can be read, and
 * CloseDocumentProperties releases the file, which ExtractPropertyValues always does in its
 * finally block.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.Services.Protocols;
using DSOFile;
using Pelvera.DocKIT.Controls;
using System.Runtime.InteropServices;
using Pelvera.SharePoint.Remoting.Helpers;
using Pelvera.SharePoint.Remoting.Utilities;
using Pelvera.SharePoint.Remoting.SP2010;
using Pelvera.SharePoint.Remoting.SP2013;
using Pelvera.SharePoint.Remoting.SP2016;
using Pelvera.SharePoint.Remoting.Security;
using Pelvera.SharePoint.Remoting;
using Microsoft.SharePoint.Client;
using Logging;
using BdcFields;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// The true argument to Open requests read-only access, and the result is IsOleFile.
        /// fileObject is assigned before Open, so after a failed open the caller still holds an
        /// instance to close. Exceptions are logged with the file path and location and give false.
        /// </summary>
        private bool TryOpenOleFile(string sourcefilepath, string sourcelocation, ref _OleDocumentProperties fileObject)
        {
            bool isoledoc = false;
            try
            {
                fileObject = new OleDocumentProperties();

                fileObject.Open(sourcefilepath, true, dsoFileOpenOptions.dsoOptionDefault);

                isoledoc = fileObject.IsOleFile;

            }
            catch (Exception ex)
            {
                isoledoc = false;
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogFileOpenFailed, sourcefilepath, sourcelocation, ex.Message);
            }
            return isoledoc;
        }
        /// <summary>
        /// The file counts as readable when the summary Version parses to a positive number or
        /// IsOleFile is true. Example: Version "16.0" gives 16, so the result is true even if
        /// IsOleFile is false. A Version that does not parse leaves version at 0.
        /// </summary>
        private bool TryOpenOleDocument(string sourcefilepath, string sourcelocation, ref _OleDocumentProperties fileObject)
        {
            bool isoledoc = false;
            double version = 0;
            try
            {
                fileObject = new OleDocumentPropertiesClass();
                fileObject.Open(sourcefilepath, true, dsoFileOpenOptions.dsoOptionDefault);
                try
                {
                    if (HasReadableSummaryProperties(fileObject))
                    {
                        string docversion = fileObject.SummaryProperties.Version;

                        if (docversion != null)
                        {
                            double.TryParse(docversion, out version);
                        }
                    }

                    isoledoc = version > 0 || fileObject.IsOleFile;
                }
                catch (Exception ex)
                {
                    // A failure while reading the version gives false but keeps fileObject, so the
                    // caller can still close it.
                    isoledoc = false;
                    LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogOleDocumentOpenFailed, ConstantsUtility.OLEDocumentVersionReadKeyword, sourcefilepath, sourcelocation, ex.Message);
                }
            }
            catch (Exception ex)
            {
                isoledoc = false;
                // Cleared so CloseDocumentProperties skips an object that could not be opened.
                fileObject = null;
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogOleDocumentOpenFailed, sourcefilepath, sourcelocation, ex.Message);
            }
            return isoledoc;
        }
        /// <summary>
        /// Close(false) closes without saving. Assigning null clears only this parameter, not the
        /// caller's variable. Close failures are only logged, and the method always returns true.
        /// </summary>
        private bool CloseDocumentProperties(_OleDocumentProperties fileObject, string fileName)
        {
            try
            {
                if (fileObject != null)
                {
                    fileObject.Close(false);
                    fileObject = null;
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogFileClosedFailed, ex.Message, fileName);
            }
            return true;
        }
        /// <summary>
        /// Touching SummaryProperties throws when the property set cannot be read, so true means it
        /// is accessible. A null fileObject gives false without logging; doc only labels the log
        /// entry.
        /// </summary>
        private bool HasReadableSummaryProperties(_OleDocumentProperties fileObject)
        {
            bool status = false;
            string doc = string.Empty;
            try
            {
                if (fileObject != null)
                {
                    doc = fileObject.Path + fileObject.Name;
                    var val = fileObject.SummaryProperties.ToString();  //Since we are only concerned whether it could be opened as OLE or not.
                    status = true;
                }
            }
            catch (Exception ex)
            {
                status = false;
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogFileSummaryPropertyReadFailed, doc, ex.Message);
            }
            return status;
        }
        /// <summary>
        /// Same probe applied to CustomProperties.
        /// </summary>
        private bool HasReadableCustomProperties(_OleDocumentProperties fileObject)
        {
            bool status = false;
            string doc = string.Empty;
            try
            {
                if (fileObject != null)
                {
                    doc = fileObject.Path + fileObject.Name;
                    var val = fileObject.CustomProperties.ToString();  //Since we are only concerned for custom properties.
                    status = true;
                }
            }
            catch (Exception ex)
            {
                status = false;
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogFileCustomPropertyReadFailed, doc, ex.Message);
            }
            return status;
        }

        /// <summary>
        /// Returns the collected texts, or an empty string when none were collected. isinconsistent
        /// is set when a required top-level field ends up empty.
        /// </summary>
        private string ExtractPropertyValues(RemoteDocument document, string sourcefilepath, out bool isinconsistent)
        {
            _OleDocumentProperties fileObject = null;

            StringBuilder errstr = new StringBuilder();
            isinconsistent = false;
            // Passed as the location text to the open methods and to the close log label.
            string tabname = ConstantsUtility.OLEDocumentOpeningOldDLLMessage;
            try
            {
                // The file is opened only when IsOLEMapped is set or names are listed; otherwise
                // fileObject stays null and the readability probe below returns false.
                if (IsOLEMapped || olepropertynames.Count > 0)
                {
                    if (TryOpenOleFile(sourcefilepath, tabname, ref fileObject))
                    {
                        WriteOLEDocumentVersionInformation = true;
                    }

                    else
                    {
                        // The object from the failed first attempt is closed before
                        // TryOpenOleDocument replaces it.
                        CloseDocumentProperties(fileObject, string.Format(ConstantsUtility.ConnectorLogFileMapping, tabname, sourcefilepath));
                        WriteOLEDocumentVersionInformation = TryOpenOleDocument(sourcefilepath, tabname, ref fileObject);
                    }
                }
                else
                {
                    WriteOLEDocumentVersionInformation = false;
                }


                string value = "";
                string originalvalue = "";
                BdcField currentField = null;

                // Holds the summary-readability probe. When it is false, including when fileObject
                // is null, every mapped name gets an empty value and so goes to its default.
                bool isCheckedOut = HasReadableSummaryProperties(fileObject);
                foreach (string field in olepropertynames)
                {
                    foreach (MappingColumns mapcolumn in ImportSettings.ColumnMapping.Columns)
                    {
                        // The first OLE custom-property mapping whose Destination equals the name
                        // is used. A name with no entry in NetDocumentsFieldNameVsFieldForAll ends
                        // the scan for that name.
                        if (string.Equals(mapcolumn.Destination, field, StringComparison.InvariantCultureIgnoreCase) && string.Equals(mapcolumn.type, ConstantsUtility.OleCustomPropertyKeyword, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (!ColumnRegistry.NetDocumentsFieldNameVsFieldForAll.ContainsKey(field.Trim()))
                                break;
                            string spvalue = string.Empty;
                            currentField = ColumnRegistry.NetDocumentsFieldNameVsFieldForAll[field.Trim()];

                            if (isCheckedOut)
                            {
                                // The Source keyword selects one of eight summary properties.
                                // value is declared outside the loops, so a keyword matching no
                                // case keeps the value from the previous name.
                                switch (mapcolumn.Source.Trim())
                                {
                                    case ConstantsUtility.OleAuthorKeyword:
                                        value = fileObject.SummaryProperties.Author;
                                        break;
                                    case ConstantsUtility.OleCategoryKeyword:
                                        value = fileObject.SummaryProperties.Category;
                                        break;
                                    case ConstantsUtility.OleCommentsKeyword:
                                        value = fileObject.SummaryProperties.Comments;
                                        break;
                                    case ConstantsUtility.OleCompanyKeyword:
                                        value = fileObject.SummaryProperties.Company;
                                        break;
                                    case ConstantsUtility.OleKeywordsKeyword:
                                        value = fileObject.SummaryProperties.Keywords;
                                        break;
                                    case ConstantsUtility.OleManagerKeyword:
                                        value = fileObject.SummaryProperties.Manager;
                                        break;
                                    case ConstantsUtility.OleSubjectKeyword:
                                        value = fileObject.SummaryProperties.Subject;
                                        break;
                                    case ConstantsUtility.OleTitleKeyword:
                                        value = fileObject.SummaryProperties.Title;
                                        break;
                                    default:
                                        break;
                                }

                            }
                            else
                            {
                                value = "";
                                originalvalue = "";
                            }
                            // A null property becomes empty so the string calls below can run on
                            // it.
                            if (value == null)
                                value = "";
                            originalvalue = "";
                            spvalue = document.ApplyFieldValue(currentField, value, out originalvalue);

                            // No DefaultType check is made here: the default replaces the value
                            // whenever ApplyFieldValue returned text or the value is empty, unless
                            // DefaultValue equals CompleteExpression. Example: empty Title with
                            // DefaultValue "Untitled" gives "Untitled".
                            if (!string.IsNullOrEmpty(spvalue) || string.IsNullOrEmpty(value))
                            {
                                if (!string.Equals(mapcolumn.DefaultValue, ConstantsUtility.CompleteExpression, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    value = mapcolumn.DefaultValue;
                                    spvalue = document.ApplyFieldValue(currentField, value, out originalvalue);
                                }
                            }

                            bool iswarninginput = false;
                            // Without settingsinstance every field is checked for emptiness; with
                            // it, only names in FileTypesWithOptionsList.
                            if (settingsinstance == null)
                            {
                                iswarninginput = true;
                            }
                            else
                            {
                                iswarninginput = settingsinstance.FileTypesWithOptionsList.Contains(currentField.Name);
                            }

                            switch (currentField.Kind)
                            {
                                case ConstantsUtility.NetDocumentMultipleStringType:
                                case ConstantsUtility.NetDocumentMultipleLookupType:
                                    if (ColumnRegistry.MultiValueDictionary.ContainsKey(currentField))
                                    {
                                        StringCollection spsmuiitems = ColumnRegistry.MultiValueDictionary[currentField];
                                        string[] splitnetdocsmultivalues = null;
                                        // Quoted values go to SplitStringWithQuotes, others split
                                        // on semicolons; trimmed out values from failed
                                        // TryMatchValue calls are added to the shared collection.
                                        if (value.StartsWith(ConstantsUtility.DoubleQuoteKeyword) && value.EndsWith(ConstantsUtility.DoubleQuoteKeyword))
                                        {
                                            splitnetdocsmultivalues = ListValueSplitter.FieldNameEncoder.SplitStringWithQuotes(value);
                                        }
                                        else
                                        {
                                            splitnetdocsmultivalues = value.Split(';');
                                        }

                                        foreach (string item in splitnetdocsmultivalues)
                                        {
                                            string valtochk = string.Empty;

                                            if (!BdcField.TryMatchValue(spsmuiitems, item, out valtochk))
                                            {
                                                spsmuiitems.Add(valtochk.Trim());
                                            }
                                        }
                                        splitnetdocsmultivalues = null;

                                        if (iswarninginput)
                                        {
                                            bool isiterationreqd = false;

                                            isiterationreqd = settingsinstance == null ? currentField.IsEnabled : true;

                                            // Warns only for a top-level field whose originalvalue
                                            // is empty after removing quotes and trimming;
                                            // IsEnabled decides only when settingsinstance is
                                            // null.
                                            if (isiterationreqd && String.Equals(currentField.ParentName, string.Empty, StringComparison.Ordinal) && String.Equals(originalvalue.Replace(ConstantsUtility.DoubleQuoteKeyword, "").Trim(), string.Empty, StringComparison.Ordinal))
                                            {
                                                isinconsistent = true;
                                                errstr.Append(ConstantsUtility.ExceptionOpenSemiColon + currentField.Title + ConstantsUtility.WarningNetDocumentsMetadataValueNullOrEmpty);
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
                                    // The choice kind is not listed here, so choice fields fall to
                                    // the default branch and get the exact-empty check.
                                    break;
                                default:
                                    if (iswarninginput)
                                    {
                                        bool ismandatoryreqd = settingsinstance == null ? currentField.IsEnabled : true;
                                        if (ismandatoryreqd && String.Equals(currentField.ParentName, string.Empty, StringComparison.Ordinal) && String.Equals(originalvalue, string.Empty, StringComparison.Ordinal))
                                        {
                                            isinconsistent = true;
                                            errstr.Append(ConstantsUtility.ExceptionOpenSemiColon + currentField.Title + ConstantsUtility.WarningNetDocumentsMetadataValueNullOrEmpty);
                                        }
                                    }
                                    break;
                            }
                            // A nonempty ApplyFieldValue text is appended with ErrorSemiColon, and
                            // a required, empty, top-level field also marks the item inconsistent.
                            if (spvalue != string.Empty)
                            {
                                errstr.Append(spvalue + ConstantsUtility.ErrorSemiColon);

                                if (iswarninginput)
                                {
                                    bool ismandatoryreqd = settingsinstance == null ? currentField.IsEnabled : true;
                                    if (ismandatoryreqd && String.Equals(currentField.ParentName, string.Empty, StringComparison.Ordinal) && String.Equals(originalvalue, string.Empty, StringComparison.Ordinal))
                                    {
                                        isinconsistent = true;
                                    }
                                }
                            }
                            // Stops scanning mappings after the first match for this name.
                            break;
                        }
                    }
                }

            }
            catch (COMException ex)
            {
                // COM errors add the path, the read-error text and the message to the result, and
                // log the error code, source and target site.
                errstr.Append(ConstantsUtility.ExceptionOpenSemiColon + sourcefilepath + ConstantsUtility.ReadPropertryValueError);
                errstr.Append(ex.Message);
                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.ConnectorLogOLEComError, ex.Message, ex.ErrorCode, ex.Source, ex.TargetSite);
            }
            catch (Exception ex)
            {
                // Other exceptions add the same text, and the whole collected text is logged.
                errstr.Append(ConstantsUtility.ExceptionOpenSemiColon + sourcefilepath + ConstantsUtility.ReadPropertryValueError);
                errstr.Append(ex.Message);

                LogManager.GetLogWriter().WriteToLog(ConstantsUtility.ConnectorMessageTypeInformation, ConstantsUtility.OLEDocumentOpeningOldDLLMessage, errstr.ToString());
            }
            finally
            {
                // Runs on success and failure alike; a null fileObject is skipped.
                CloseDocumentProperties(fileObject, string.Format(ConstantsUtility.ConnectorLogFileMapping, tabname, sourcefilepath));
            }

            if (errstr.Length == 0)
            {
                return string.Empty;
            }
            else
            {
                return errstr.ToString();
            }
        }
    }

}
