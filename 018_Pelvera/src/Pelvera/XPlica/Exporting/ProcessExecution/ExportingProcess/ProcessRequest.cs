/*
 * Handles part of a SharePoint export run. It writes metadata onto remote files, folders and list
 * items. It resolves managed metadata term paths one level at a time and adds whatever tail of the
 * path is missing. It decides whether a source file or item should be created in the target,
 * exports the file or a list item's attachments, and builds filter expressions for task list
 * migration from migration rules. These methods share instance fields rather than passing results
 * back. CheckFile and CreateFile leave the target item in objRemoteListItem for Export to
 * synchronize. The where-clause parsers write strFilter, objNodes and blnIsCompleteFilter for
 * later steps to read. Failures are mostly logged and reported through lngErrorCode and
 * oCurrentStatus instead of being thrown.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.MetadataManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.FilterOptions;
using Pelvera.XPlica.Exporting.ProcessExecution.ExportFolderTemplate;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.Resources.Properties;
using Pelvera.XPlica.Exporting.UIComponent.LogUpdation;
using Pelvera.XPlica.Exporting.XPlicaListManagement14;

namespace Pelvera.XPlica.Exporting.ProcessExecution.ExportingProcess
{
    /// <summary>
    /// Class Holds the Export processes
    /// </summary>
    public partial class ProcessRequest : RequestHandler
    {
        #region CustomXPlicaMethods

        /// <summary>
        /// Method to set the metadata value to the specified remote object
        /// </summary>
        /// <param name="oRemoteObject">Remote object</param>
        /// <param name="strFieldInternalName">Field internal name</param>
        /// <param name="strValue">Value</param>
        internal void SetMetadataValue(IRemoteObject oRemoteObject, string strFieldInternalName, string strValue)
        {
            // The branch is chosen by exact runtime type equality, so an object whose type is none
            // of these three is left untouched without any error. A null oRemoteObject throws from
            // GetType before any branch is tested.
            if (typeof(Pelvera.SharePoint.Remoting.SPFile).Equals(oRemoteObject.GetType()))
            {
                SPFile remoteFile = null;
                remoteFile = oRemoteObject as SPFile;
                // A file always gets its value prefixed with LookupIDSeparator, whatever list it
                // belongs to.
                remoteFile.SetMetadataValue(strFieldInternalName, ProcessRequest.LookupIDSeparator + strValue);
                remoteFile = null;
            }
            else if (typeof(Pelvera.SharePoint.Remoting.SPFolder).Equals(oRemoteObject.GetType()))
            {
                SPFolder remoteFolder = null;
                remoteFolder = oRemoteObject as SPFolder;

                // A folder gets the LookupIDSeparator prefix only when its containing list is a
                // document library. A folder in any other kind of list gets the raw value, like a
                // list item does.
                if (remoteFolder.ContainingList.BaseType == (int)SPBaseType.DocumentLibrary)
                {
                    strValue = ProcessRequest.LookupIDSeparator + strValue;
                }

                remoteFolder.SetMetadataValue(strFieldInternalName, strValue);

                remoteFolder = null;
            }
            else if (typeof(Pelvera.SharePoint.Remoting.SPListItem).Equals(oRemoteObject.GetType()))
            {
                SPListItem remoteItem = null;
                remoteItem = oRemoteObject as SPListItem;
                // A list item gets the value exactly as passed in, with no prefix.
                remoteItem.SetMetadataValue(strFieldInternalName, strValue);
                remoteItem = null;
            }
        }

        /// <summary>
        /// Method to retrieve term details through the list management service, adding the missing terms
        /// </summary>
        /// <param name="objField">Field details</param>
        /// <param name="strTerms">Terms belonging to a particular taxonomy field (MMD)</param>
        /// <returns>Term details</returns>
        internal TermDetails GetTermDetails(SPField objField, string strTerms)
        {
            // objTerm stays null in several cases: the field is null, the field does not allow
            // fill-in terms, every level of the path already exists, or adding the missing terms
            // fails. Callers get a non-null result only when a term was actually added.
            TermDetails objTerm = null;
            string strError = string.Empty;

            if (objField != null && objField.AllowTaxonomyFillInChoice)
            {
                // The value is a delimited term path, for example A, B and C joined with
                // Constants.Delimiter, which becomes the levels ["A","B","C"]. Empty entries are
                // removed, so a doubled or trailing delimiter does not create an empty level.
                string[] arrTerms = strTerms.Split(new string[] { Constants.Delimiter }, StringSplitOptions.RemoveEmptyEntries);
                string strMissingTermLabel = string.Empty;
                string strTermLabels = string.Empty;

                // parentTermId starts at the term set ID. If the very first level is missing, the
                // new terms are therefore added directly under the term set.
                string parentTermId = objField.TermSetID;
                bool blnValidColumnValue = true;
                bool blnInvalidColumnValue = false;
                // The list's result size limit is read once and passed to each lookup in the loop
                // below.
                int iMaxTaxonomyCollectionResultSize = objField.ContainingList.MaxTaxonomyCollectionResultSize;

                /*
                 Set default status of column value validation to true

                 Set result of column value validation to false if a given term label contains one of the invalid characters (", ;, <, >, |)
                 Do not proceed
                 */

                try
                {
                    for (int iTermLabelIndex = 0; iTermLabelIndex < arrTerms.Length; iTermLabelIndex++)
                    {
                        string termLabel = arrTerms[iTermLabelIndex];
                        // Any level containing one of these characters marks the whole value
                        // invalid. The scan stops at the first such level.
                        if (termLabel.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            blnInvalidColumnValue = true;
                            blnValidColumnValue = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // An unexpected failure while scanning disables the lookup and add steps. No
                    // error text is set, so the method simply returns null.
                    blnValidColumnValue = false;
                    LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, new object[] { "Term label validation failed:", ex.Message });
                }

                if (blnInvalidColumnValue)
                {
                    // This throw sits outside the validation try block, so the invalid-label
                    // exception reaches the caller instead of being logged and swallowed.
                    throw new InvalidTermLabelException(strTerms);
                }

                // Each pass looks up a longer prefix of the path. With ["A","B","C"] the queries
                // are the term set ID followed by "A", then by "A" and "B", then by "A", "B" and
                // "C", all joined with the delimiter.
                for (int iIndex = 0; iIndex < arrTerms.LongLength; iIndex++)
                {
                    try
                    {
                        if (!blnValidColumnValue) { break; }

                        // The term set ID is placed first so that each prefix lookup is scoped to
                        // this field's term set.
                        strTermLabels = objField.TermSetID + Constants.Delimiter + string.Join(Constants.Delimiter, arrTerms, 0, iIndex + 1);
                        TermDetails termDetails = GetTermDetails(objField, strTermLabels, iMaxTaxonomyCollectionResultSize);

                        if (termDetails == null)
                        {
                            // At the first level not found, all remaining labels from that level
                            // onward become the missing tail. For example, if "A" exists but "A"
                            // and "B" do not, the tail is "B" and "C" joined with the delimiter,
                            // to be added under A's GUID.
                            strMissingTermLabel = string.Join(Constants.Delimiter, arrTerms, iIndex, arrTerms.Length - iIndex);
                            break;
                        }
                        else
                        {
                            // parentTermId always holds the GUID of the deepest level found so
                            // far, which becomes the parent for any missing tail.
                            parentTermId = termDetails.TermGUID;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A lookup failure records an error and clears the valid flag. The check
                        // at the top of the next pass then ends the loop, and the error is thrown
                        // as an ApplicationException at the end.
                        blnValidColumnValue = false;
                        strError = "Failure occurred when validating terml labels";
                        LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, new object[] { "xxx Debug replace:", ex.Message });
                    }
                }

                try
                {
                    // Adding happens only when every lookup succeeded and at least one level was
                    // missing. A fully existing path skips this and returns null.
                    if (blnValidColumnValue && !String.IsNullOrEmpty(strMissingTermLabel))
                    {
                        // The missing tail is added in one call under parentTermId. A parentTermId
                        // that is not a GUID string makes the Guid constructor throw, which is
                        // caught just below.
                        objTerm = objListManagement.AddTerm(objField.ParentList.ID, objField.InternalName, new System.Guid(parentTermId), strMissingTermLabel);
                    }
                }
                catch (Exception ex)
                {
                    // The add failure's message becomes strError, so it surfaces as an
                    // ApplicationException rather than a null result.
                    strError = ex.Message;
                    LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, ex.Message);
                }
            }

            // Both lookup and add failures funnel through strError. A method-level failure
            // therefore always reaches the caller as an ApplicationException carrying the recorded
            // message.
            if (!string.IsNullOrWhiteSpace(strError))
            {
                throw new ApplicationException(strError);
            }

            return objTerm;
        }

        /// <summary>
        /// Method to retrieve term details from an object
        /// </summary>
        /// <param name="objField">Field details</param>
        /// <param name="strTerms">Terms belonging to a particular taxonomy field (MMD)</param>
        /// <returns>Term details</returns>
        internal static SPField.TaxonomyServiceConsumer.TermDetails GetTaxonomyTermDetails(SPField objField, string strTerms)
        {
            // This works like the instance GetTermDetails, but it asks the field itself for term
            // lookups and additions instead of the list management service. That lets it run
            // without a request instance. It also returns null unless a term was added.
            SPField.TaxonomyServiceConsumer.TermDetails objTerm = null;
            string strError = string.Empty;

            if (objField != null && objField.AllowTaxonomyFillInChoice)
            {
                // The path is split the same way as in GetTermDetails, so the same example
                // ["A","B","C"] applies.
                string[] arrTerms = strTerms.Split(new string[] { Constants.Delimiter }, StringSplitOptions.RemoveEmptyEntries);
                string strMissingTermLabel = string.Empty;
                string strTermLabels = string.Empty;

                /*
                 Set default status of column value validation to true

                 Set result of column value validation to false if a given term label contains one of the invalid characters (", ;, <, >, |)
                 Do not proceed
                 */

                string strTermId = Guid.Empty.ToString();
                // As in GetTermDetails, this valid flag gates the lookup loop and the add step.
                // The invalid flag selects the exception thrown once scanning ends.
                bool blnValidColumnValue = true;
                bool blnInvalidColumnValue = false;

                try
                {
                    for (int iTermLabelIndex = 0; iTermLabelIndex < arrTerms.Length; iTermLabelIndex++)
                    {
                        string termLabel = arrTerms[iTermLabelIndex];
                        // Labels containing these characters are rejected before any lookup, so no
                        // partial path is looked up or added.
                        if (termLabel.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            blnInvalidColumnValue = true;
                            blnValidColumnValue = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A scan failure only disables the later steps. Without error text, the method
                    // returns null instead of throwing.
                    blnValidColumnValue = false;
                    LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, new object[] { "Term label validation failed:", ex.Message });
                }

                if (blnInvalidColumnValue)
                {
                    // The invalid-label exception is thrown outside the try block, so callers see
                    // it directly.
                    throw new InvalidTermLabelException(strTerms);
                }

                for (int iIndex = 0; iIndex < arrTerms.LongLength; iIndex++)
                {
                    try
                    {
                        if (!blnValidColumnValue) { break; }

                        // Unlike the instance method, the prefix starts with the delimiter and has
                        // no term set ID. ["A","B"] yields the delimiter followed by "A", then the
                        // delimiter followed by "A", the delimiter and "B".
                        strTermLabels = Constants.Delimiter + string.Join(Constants.Delimiter, arrTerms, 0, iIndex + 1);
                        SPField.TaxonomyServiceConsumer.TermDetails termDetails = objField.GetTermDetails(strTermLabels);

                        if (termDetails == null)
                        {
                            // The labels from the first unresolved level to the end form the tail
                            // handed to AddTerm in one call.
                            strMissingTermLabel = string.Join(Constants.Delimiter, arrTerms, iIndex, arrTerms.Length - iIndex);
                            break;
                        }
                        else
                        {
                            // strTermId follows the deepest resolved level. It keeps the
                            // Guid.Empty text when even the first level is missing, and AddTerm
                            // then receives that as the parent ID.
                            strTermId = (termDetails.TermGuid);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A lookup exception stops further lookups at the next pass and later
                        // becomes an ApplicationException.
                        blnValidColumnValue = false;
                        strError = "Failure occurred when validating terml labels";
                        LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, new object[] { "xxx Debug replace:", ex.Message });
                    }
                }
                try
                {
                    // The field adds the tail only if no lookup failed and some level was missing.
                    if (blnValidColumnValue && !String.IsNullOrEmpty(strMissingTermLabel))
                    {
                        objTerm = objField.AddTerm(strTermId, strMissingTermLabel);
                    }
                }
                catch (Exception ex)
                {
                    // The add failure is recorded so that it is rethrown below as an
                    // ApplicationException.
                    strError = ex.Message;
                    LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, ex.Message);
                }
            }

            // Recorded errors are thrown here, after both the lookup and add phases have finished.
            if (!string.IsNullOrWhiteSpace(strError))
            {
                throw new ApplicationException(strError);
            }

            return objTerm;
        }

        #endregion

        #region CustomMethods

        /// <summary>
        /// Method to validate the file exsits in the object
        /// </summary>
        /// <param name="oTargetList">Target folder</param>
        /// <param name="oFile">File Detail</param>
        /// <returns>return true if the file exsits or else return false</returns>
        private bool CheckFile(SPFolder oTargetList, SPFile oFile)
        {
            // The existence flag is reset on every call, so a result from a previous file cannot
            // carry over.
            blnFileAlreadyExists = false;

            RemoteObjectType objectType = RemoteObjectType.File;
            object oRemoteObject = null;
            // blnExsit starts true, and a true return tells Export to create the target. A
            // document library source skips every check and returns true. So does an item action
            // other than Update, and so does a column string that is empty when existing-item
            // settings are unsupported.
            bool blnExsit = true;

            try
            {
                //Check the object Type
                if (base.oCurrentSourceList.BaseType != (int)SPBaseType.DocumentLibrary)
                {
                    // The version-conflict flag is cleared per item, before any lookup, so it
                    // reflects only this item.
                    this.blnSharePointItemVersionConflict = false;
                    //Update the Current Status.
                    base.UpdateCurrentStatus(oFile.Name);

                    //Check if no item action is set
                    if (base.oProcessOptions.ItemOptions.ItemAction == ItemActionOptions.None)
                    {
                        // With no item action configured, the item is created without looking for
                        // an existing one.
                        return true;
                    }

                    //Check the Item Option
                    if (base.oProcessOptions.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        // strColumnsForExistingItem is a comma-separated list of key columns. For
                        // example, "Title, Code" gives two columns, each resolved and added to
                        // nvcKeyFields. The combined key is then used to find a matching target
                        // item.
                        if (!string.IsNullOrEmpty(strColumnsForExistingItem))
                        {
                            //Initialize the name value collection
                            nvcKeyFields = new System.Collections.Specialized.NameValueCollection();
                            //Spil the values from colums for the column string
                            string[] arrStrings = strColumnsForExistingItem.Split(',');
                            //Loop each existing item configuration
                            foreach (string strColumn in arrStrings)
                            {
                                //Check if the column exisit for the target 
                                CheckColumnsForExistingItemSetting(strColumn.Trim());
                                //Get the value for the current column
                                GetValueForExistingItemCheck(oFile, strColumn);
                                //Check if the valeus is empty
                                if (objColumn == null)
                                {
                                    // The column could not be resolved. The run records error -700
                                    // with a configuration message naming the column, logs it,
                                    // clears the status and stops checking the remaining columns.
                                    // The method then returns false, so nothing is created.
                                    lngErrorCode = -700;
                                    oCurrentStatus.Target = "";
                                    oCurrentStatus.Message = AppResources.RIGHT_CONFIGURATIONS_ITEM_SOURCE_LINK + strColumn + AppResources.NO_NEST_VALUE_LINK;
                                    UpdateLogFile();
                                    ReadString();
                                    ClearProcessStatus();
                                    blnExsit = false;
                                    break;
                                }
                                else if (objFile == null)
                                {
                                    // The column resolved but no source value was found. This is
                                    // handled the same way as an unresolved column: error -700, a
                                    // log entry, a false return and no creation.
                                    lngErrorCode = -700;
                                    oCurrentStatus.Target = "";
                                    oCurrentStatus.Message = AppResources.RIGHT_CONFIGURATIONS_ITEM_SOURCE_LINK + strColumn + AppResources.NO_NEST_VALUE_LINK;
                                    UpdateLogFile();
                                    ReadString();
                                    ClearProcessStatus();
                                    blnExsit = false;
                                    break;
                                }
                                else
                                {
                                    //Set the value for the key fields
                                    nvcKeyFields.Set(objColumn.InternalName, strValue);
                                }
                                // objColumn and objFile are fields filled by the two helper calls
                                // above. They are cleared after each column so that a stale value
                                // cannot make the next column look resolved.
                                objColumn = null;
                                objFile = null;
                            }
                            // The target lookup runs only when every key column produced a value.
                            if (blnExsit)
                            {
                                //Get the remote item by the query
                                oRemoteObject = oTargetList.GetRemoteObjectByReference(nvcKeyFields, ref objectType, SPViewScope.Default);

                                // Only a list item result is stored. For any other result type,
                                // objRemoteListItem keeps whatever it held before.
                                if (objectType == RemoteObjectType.ListItem)
                                {
                                    // objRemoteListItem is shared with Export, which synchronizes
                                    // whatever item ends up here.
                                    objRemoteListItem = oRemoteObject as SPListItem;
                                }

                                //Check if there is any existed item
                                if (objRemoteListItem != null && objRemoteListItem.Exists)
                                {
                                    //Check the action and return accordingly
                                    if (base.oProcessOptions.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.Overwrite)
                                    {
                                        // Overwrite and CreateNewVersion both return true, which
                                        // leads Export to create or reuse the item. Any other
                                        // option also reaches the final return with blnExsit still
                                        // true.
                                        return true;
                                    }
                                    else if (base.oProcessOptions.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.CreateNewVersion)
                                    {
                                        return true;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // An empty key-column setting is a configuration error only when
                            // existing-item settings are supported. In that case error -700 is
                            // logged against the target library and false is returned.
                            if (blnIsExistingItemSettingsSupport)
                            {
                                blnExsit = false;
                                lngErrorCode = -700;
                                oCurrentStatus.Message = AppResources.RIGHT_CONFIGURATIONS_ITEM_SOURCE;
                                oCurrentStatus.Target = strTargetLibraryName;
                                UpdateLogFile();
                                ReadString();
                                ClearProcessStatus();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception counts as "do not create" and is logged, not rethrown.
                blnExsit = false;
                LogWriter.GetInstance().WriteToLog(AppResources.FAILURE, Settings.Default.EnableLogging, ex.Message);
            }
            return blnExsit;
        }

        /// <summary>
        /// Method to export the file
        /// </summary>
        /// <param name="oTargetList">Target folder</param>
        /// <param name="oFileVersion">Source object</param>
        /// <param name="strTargetUrl">Target URL</param>
        /// <param name="dblTransferPerRequest">Transfer per request</param>
        /// <param name="oFileStream">fileStream</param>
        /// <param name="dblFileSize">File Size</param>
        private void Export(SPFolder oTargetList, object oFileVersion, string strTargetUrl, double dblTransferPerRequest, System.IO.Stream oFileStream, double dblFileSize)
        {
            // oFile stays null when oFileVersion is neither an SPFile nor an SPFileVersion.
            // CheckFile then receives null.
            SPFile oFile = null;
            SPFileVersion oSourceFileVersion = null;

            try
            {
                //Get the SPFile or SPFileVersion
                if (typeof(Pelvera.SharePoint.Remoting.SPFile).Equals(oFileVersion.GetType()))
                {
                    // A plain file is used directly.
                    oFile = oFileVersion as SPFile;
                }
                else if (typeof(Pelvera.SharePoint.Remoting.SPFileVersion).Equals(oFileVersion.GetType()))
                {
                    // For a version, its parent file is what CheckFile examines, not the version
                    // object.
                    oSourceFileVersion = oFileVersion as SPFileVersion;
                    oFile = oSourceFileVersion.File;
                }

                //Check  if the file exsits
                if (CheckFile(oTargetList, oFile))
                {
                    //Do Export
                    CreateFile(oTargetList, ref objRemoteListItem, strTargetUrl);
                }

                //Check if the result is success or not.
                if (objRemoteListItem != null)
                {
                    // objRemoteListItem is set either by CheckFile's lookup or by CreateFile
                    // through the ref argument. When it is set, the attachment status is reset
                    // before the stream is synchronized to that item.
                    objRemoteListItem.ResetAttachmentStatus();
                    //Synchronize the object
                    SynchronizeObject(oFileStream, objRemoteListItem, strTargetUrl);
                }
            }
            catch (Exception ex)
            {
                //Set the global result code as failed
                lngErrorCode = -801;
                //Log the exception detail to log files if enabled
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_METHOD_NAME, Settings.Default.EnableLogging, ex.Message);
            }
        }

        /// <summary>
        /// Method to export the attachments of a list item
        /// </summary>
        /// <param name="oSPListItem">List item</param>
        /// <param name="oTargetList">Target folder</param>
        private void ExportAttachment(SPListItem oSPListItem, SPFolder oTargetList)
        {
            // Attachments are read one by one into oFileStream and copied. The running size totals
            // are updated for each attachment before it is copied.
            SPFile _oAttachment = null;
            System.IO.Stream oFileStream = null;

            try
            {
                //Check for the attachment
                if ((oSPListItem.Attachments != null) && (oSPListItem.Attachments.Files.Count > 0))
                {
                    //Loop each attachment
                    foreach (string strFileName in oSPListItem.Attachments.Files)
                    {
                        // Each attachment has its own try block, so a failure on one attachment is
                        // logged and the loop continues with the next.
                        try
                        {
                            // The attachment is fetched by the file name listed in the item's
                            // attachment collection.
                            _oAttachment = oSPListItem.Attachments.GetAttachment(strFileName);
                            oCurrentStatus.Source = _oAttachment.AbsoluteUrl;
                            // GetValidLength converts the reported size. The result is added both
                            // to lngActualSize and, cast to ulong, to lngTotalSize.
                            fileSize = GetValidLength(_oAttachment.Size);
                            oCurrentStatus.Size = fileSize.ToString();
                            lngActualSize += fileSize;
                            lngTotalSize += (ulong)fileSize;
                            //Open the binary
                            oFileStream = _oAttachment.OpenBinary();
                            //Get the file
                            SPFile _oFileItem = oCurrentSourceList.GetFastFile(_oAttachment.Name, oTargetList.FolderUrl + "&FileName=" + _oAttachment.Name);

                            //Copy
                            CopyAttachment(_oFileItem, oSPListItem.AbsoluteUrl, 1, oFileStream);
                        }
                        catch (Exception ex)
                        {
                            LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_ATTACHMENT_METHOD, Settings.Default.EnableLogging, ex.Message);
                        }
                    }
                }
                else
                {
                    // An item without attachments is not an exception. It sets result code 5 and
                    // logs the source-attachment message.
                    lngErrorCode = 5;
                    oCurrentStatus.Message = AppResources.SOURCE_ATTACHMENT;
                    UpdateLogFile();
                }
            }
            catch (Exception ex)
            {
                // Errors outside the per-attachment loop, such as reading the attachment
                // collection, are logged and swallowed.
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_ATTACHMENT_METHOD, Settings.Default.EnableLogging, ex.Message);
            }
        }
        #region "Task List migration"
        /// <summary>
        /// Method Validate the Display Rule
        /// </summary>
        /// <param name="objMigrationRules">Type of Migrate rules</param>
        /// <returns>Objects of migrate rule class</returns>
        private List<MigrationRules> ValidateDisplayRule(List<MigrationRules> objMigrationRules)
        {
            // The returned list holds every input rule. Multi-value sub-rules of the listed data
            // types are expanded into one rule per value, and all other rules are copied
            // unchanged. If an exception occurs, the rules collected so far are returned.
            List<MigrationRules> objValidateMigrationRules = new List<MigrationRules>();

            try
            {
                foreach (MigrationRules objRule in objMigrationRules)
                {
                    if (objRule.SubRules != null)
                    {
                        // Only these data types are expanded. Every other type goes to the default
                        // branch and is kept as it is.
                        switch (objRule.SubRules.Type)
                        {
                            case Constants.MetaDataDatatypeURL:
                            case Constants.MetaDataDatatypeChoice:
                            case Constants.MetaDataDatatypeText:
                            case Constants.MetaDataDatatypeNote:
                            case Constants.MetaDataDatatypeUser:
                            case Constants.MetaDataDatatypeUserMulti:
                            case Constants.MetaDataDatatypeNumber:
                            case Constants.MetaDataDatatypeDate:
                                // When the value contains Constants.Delimiter, it is split on ';'.
                                // Each non-empty part becomes its own rule.
                                if (objRule.SubRules.Value.Contains(Constants.Delimiter))
                                {
                                    string[] arrValues = objRule.SubRules.Value.Split(';');
                                    int iValueCount = 0;
                                    // The text before the first AND operator is the leading part
                                    // of the display rule. IndexOf returns -1 when no AND operator
                                    // is present, and the leading part is then empty.
                                    int iValueCheck = objRule.DisplayRule.IndexOf(Constants.WhereClauseAndOperator);
                                    string Displayrulevalue = iValueCheck >= 0 ? objRule.DisplayRule.Substring(0, iValueCheck) : string.Empty;
                                    // SubStrdisplayrule is the display rule up to and including
                                    // the first LessthanSymbol. If that symbol is absent, IndexOf
                                    // returns -1, the length becomes 0 and the prefix is empty.
                                    string SubStrdisplayrule = objRule.DisplayRule.Substring(0, objRule.DisplayRule.IndexOf(Constants.LessthanSymbol) + 1);
                                    // Inside the prefix, the leading part before the first AND
                                    // operator is replaced with its left-trimmed form.
                                    if (!string.IsNullOrEmpty(Displayrulevalue))
                                        SubStrdisplayrule = SubStrdisplayrule.Replace(Displayrulevalue, WhereClauseHelper.LTrim(Displayrulevalue));
                                    foreach (string strValue in arrValues)
                                    {
                                        if (!string.IsNullOrEmpty(strValue))
                                        {
                                            // Only non-empty parts are counted. With "x;;y" the
                                            // parts are ["x","","y"], two rules are produced, and
                                            // the count is 1 for x and 2 for y.
                                            iValueCount = iValueCount + 1;

                                            // Each rule is the prefix, a space, the operator, a
                                            // quoted value start and WhereClauseEnd.
                                            string strDisplayRule = (SubStrdisplayrule + Constants.SingleWhiteSpace + objRule.SubRules.Operator + " '" + strValue) + Constants.WhereClauseEnd;
                                            if (iValueCount > 1)
                                            {
                                                // Every rule after the first starts with the AND
                                                // operator. When a leading part exists, it is
                                                // removed from these later rules, so only the first
                                                // rule carries it.
                                                if (string.IsNullOrEmpty(Displayrulevalue))
                                                    strDisplayRule = Constants.WhereClauseAndOperator + strDisplayRule;
                                                else
                                                    strDisplayRule = Constants.WhereClauseAndOperator + strDisplayRule.Replace(WhereClauseHelper.LTrim(Displayrulevalue), "");
                                            }
                                            // The new rule has an empty internal rule. Its
                                            // sub-rule copies the original names, operator and
                                            // type, but holds a single value and
                                            // DropdownEqualValue.
                                            MigrationRules objMigrationRule = new MigrationRules(strDisplayRule, "");
                                            objMigrationRule.SubRules = new MetadataSubRules(objRule.SubRules.DisplayName, objRule.SubRules.InternalName, objRule.SubRules.Operator, strValue, objRule.SubRules.Type, Constants.DropdownEqualValue);
                                            objValidateMigrationRules.Add(objMigrationRule);
                                        }
                                    }
                                }
                                else
                                    objValidateMigrationRules.Add(objRule);
                                break;
                            default:
                                objValidateMigrationRules.Add(objRule);
                                break;
                        }
                    }
                    else
                        objValidateMigrationRules.Add(objRule);
                }
            }
            catch (Exception ex)
            {
                // Errors are logged, and whatever was built up to that point is returned.
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_LIST_TEMPLATE_NAME, Settings.Default.EnableLogging, ex.Message);
            }
            return objValidateMigrationRules;
        }

        /// <summary>
        /// Method Pareses the Where Clause for Doclib
        /// </summary>
        /// <param name="objMigrationRules">Objects of migrate rules</param>
        /// <param name="objTargetFieldCollection">Collection of fields in the target</param>
        /// <param name="blnDataBaseCondition">where clause or database condition</param>
        /// <returns>bool</returns>
        private bool ParseWhereClauseForTask(List<MigrationRules> objMigrationRules, SPFieldCollection objTargetFieldCollection, bool blnDataBaseCondition)
        {
            // objLeafNode and objExpressionNode carry the partly built expression from one rule to
            // the next through the per-rule overload. iIndex selects the current segment of
            // strWhereClause.
            LeafNode objLeafNode = null;
            ExpressionNode objExpressionNode = null;
            int iIndex = 0;
            int iCountIndFilter = 0;
            bool blnMigrateMetadataExists = true;
            try
            {
                char[] charSplitter = new char[] { ')', '(', ' ' };

                foreach (var strRule in objMigrationRules)
                {
                    // Rules using individual field filters are counted, and relative-date rules
                    // (changed today, this week, this month) are detected. Either finding switches
                    // the method to a complete filter instead of building one.
                    if (strRule.DisplayRule.Contains(Constants.IndividualFieldFilter))
                    {
                        iCountIndFilter = iCountIndFilter + 1;
                    }
                    if (strRule.DisplayRule.Contains(Constants.ChangedOnToday.Trim()) || strRule.DisplayRule.Contains(Constants.PairedThisWeekFilter) || strRule.DisplayRule.Contains(Constants.PairedThisMonthFilter))
                    {
                        blnMigrateMetadataExists = false;
                    }
                }

                if (iCountIndFilter > 1 || !blnMigrateMetadataExists)
                {
                    // More than one individual filter, or any relative-date rule, sets
                    // blnIsCompleteFilter. strFilter then becomes a fixed constant chosen by
                    // blnDataBaseCondition.
                    blnIsCompleteFilter = true;

                    if (blnDataBaseCondition)
                    {
                        strFilter = Constants.DataBaseConditationforDocLibMetaMigration;
                    }
                    else
                    {
                        strFilter = Constants.WhereClauseforDocLibMetaMigration;
                    }
                }
                else if (strWhereClause.Contains(WhereClauseHelper.GetAssignedToFilter(strWhereClause)))
                {
                    // The where clause is split into segments with the individual-field
                    // separators, empty segments removed. Consecutive rules that fall in the same
                    // segment form one group.
                    string[] values = strWhereClause.Split(WhereClauseHelper.GetIndividualFieldSeparators(), StringSplitOptions.RemoveEmptyEntries);
                    objNodes = new List<ExpressionNode>();

                    foreach (MigrationRules objRule in objMigrationRules)
                    {
                        // A rule stays in the current group if its internal rule, with trailing
                        // parentheses and spaces trimmed, appears in the current segment.
                        // Otherwise the segment index advances and a new group starts.
                        if (values[iIndex].Contains(objRule.InternalRule.TrimEnd(charSplitter)))
                        {
                            ParseWhereClauseforTask(objRule, ref objLeafNode, ref objExpressionNode, objTargetFieldCollection);
                        }
                        else
                        {
                            iIndex = iIndex + 1;
                            // The group just finished is added to objNodes when a new segment
                            // starts, so every group is kept.
                            objNodes.Add(objExpressionNode);
                            // Both nodes are cleared, so the next group is built from scratch
                            // rather than extending the previous one.
                            objLeafNode = null;
                            objExpressionNode = null;
                            ParseWhereClauseforTask(objRule, ref objLeafNode, ref objExpressionNode, objTargetFieldCollection);
                        }
                    }
                    // The last group is never followed by a segment change, so it is added here.
                    if (objExpressionNode != null)
                    {
                        objNodes.Add(objExpressionNode);
                    }

                    // All groups are ORed together.
                    if (objNodes.Count > 1)
                    {
                        // The groups are folded left to right. With three groups, the result is
                        // Or(Or(g0,g1),g2), wrapped in parentheses to form strFilter.
                        objExpressionNode = objNodes[0];
                        for (int iNodeIndex = 1; iNodeIndex < objNodes.Count; iNodeIndex++)
                        {
                            objExpressionNode = ExpressionNode.Or(objExpressionNode, objNodes[iNodeIndex]);
                        }
                        strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                    }
                    else
                    {
                        // With a single group, it is ANDed with the remaining leaf node to form
                        // the filter. If no group was added at all, indexing objNodes[0] throws
                        // and the catch returns false.
                        objExpressionNode = AndGroup.And(objNodes[0], objLeafNode);
                        strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                        // The nodes are cleared after use so that a later call does not see
                        // leftovers.
                        objExpressionNode = null;
                        objLeafNode = null;
                    }
                }
                else
                {
                    // Where clauses without an assigned-to filter are handled rule by rule,
                    // without segment grouping.
                    return ExportTaskListWithoutWhereClause(objMigrationRules, objTargetFieldCollection);
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_LIST_TEMPLATE_NAME, Settings.Default.EnableLogging, ex.Message);
                // Any failure is logged and reported as false. strFilter keeps whatever was last
                // assigned.
                return false;
            }
            // A true result means strFilter holds either the built filter or the fixed
            // complete-filter constant.
            return true;
        }

        /// <summary>
        /// Method Export Tasklist item without where clause
        /// </summary>
        /// <param name="objMigrationRules">Object of metadat rules</param>
        /// <param name="objTargetFieldCollection">Object of spfields</param>
        /// <returns>bool</returns>
        private bool ExportTaskListWithoutWhereClause(List<MigrationRules> objMigrationRules, SPFieldCollection objTargetFieldCollection)
        {
            // The two nodes are shared across all rules, so each rule extends the expression built
            // so far. strFilter ends up holding the filter from the last rule.
            LeafNode objLeafNode = null;
            ExpressionNode objExpresionNode = null;
            try
            {
                // objNodes is reset to an empty list. This path builds no groups, so it stays
                // empty.
                objNodes = new List<ExpressionNode>();
                foreach (MigrationRules objMigrationRule in objMigrationRules)
                {
                    ParseWhereClauseforTask(objMigrationRule, ref objLeafNode, ref objExpresionNode, objTargetFieldCollection);
                }

            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_LIST_TEMPLATE_NAME, Settings.Default.EnableLogging, ex.Message);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Method Parse the Where Clause for tasklist
        /// </summary>
        /// <param name="objMigrationRule">Object of Metadatarules</param>
        /// <param name="objLeafNode">Object of leafnode</param>
        /// <param name="objExpressionNode">object of expressionnode class</param>
        /// <param name="objTargetFieldCollection">Object of SPFieldCollection</param>
        /// <returns>bool</returns>
        private bool ParseWhereClauseforTask(MigrationRules objMigrationRule, ref LeafNode objLeafNode, ref ExpressionNode objExpressionNode, SPFieldCollection objTargetFieldCollection)
        {
            try
            {
                // All parts default to empty strings and stay empty unless both rule texts are
                // present. An empty strCondition then resets the chain below.
                string strCondition = string.Empty;
                string strFieldname = string.Empty;
                string strValue = string.Empty;
                string strDatatype = string.Empty;
                string strOperator = string.Empty;
                // The internal rule is parsed into condition, field name, data type, value and
                // operator, with types taken from the target fields.
                if (!string.IsNullOrEmpty(objMigrationRule.DisplayRule) && !string.IsNullOrEmpty(objMigrationRule.InternalRule))
                    WhereClauseHelper.ParseQueryValuesForMetadataColumns(objMigrationRule.InternalRule, ref strCondition, ref strFieldname, ref strDatatype, ref strValue, ref strOperator, objTargetFieldCollection);
                // The method keeps three states. An existing expression is extended. A single leaf
                // is combined into a new expression. With neither, a fresh node is started.
                if (objExpressionNode != null)
                {
                    // The new condition is attached to the expression with the parsed
                    // strCondition, and strFilter is rewritten from the whole expression.
                    objExpressionNode = CreateLeafNodeForLists(objExpressionNode, strCondition, strOperator, strFieldname, strDatatype, strValue);
                    strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                    // An empty condition marks the end of a chain. The ref nodes are reset so that
                    // the next rule starts fresh, while strFilter keeps this result.
                    if (string.IsNullOrEmpty(strCondition))
                    {
                        objExpressionNode = null;
                        objLeafNode = null;
                    }
                }
                else if (objExpressionNode == null && objLeafNode != null)
                {
                    // The single leaf from the previous rule and this rule's condition are joined
                    // into the first expression node.
                    objExpressionNode = CreateLeafNodeForLists(objLeafNode, strCondition, strOperator, strFieldname, strDatatype, strValue);
                    strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                }
                else if (objMigrationRule.DisplayRule.Contains(Constants.IndividualFieldFilter))
                {
                    // For an individual field filter, the parsed value carries the filter keyword.
                    // It is moved into strOperator so that the keyword comparisons below can read
                    // it.
                    strOperator = strValue;
                    DateTime toDate;
                    DateTime fromdate;
                    // Changed-today becomes a single greater-or-equal leaf on the range start,
                    // using the field's own data type.
                    if (string.Equals(strOperator, Constants.ChangedOnTodayIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                    {
                        //From & To DateTime objects 
                        GetDateRangeDetails(DateRangeEnum.ChangedOnToday, out toDate, out fromdate);
                        //Creation of DateRange object
                        objLeafNode = LeafNode.GtOrEq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat.Trim()));
                        strFilter = Constants.ParanthesisStart + objLeafNode.ToFilterString() + Constants.ParanthesisEnd;
                    }
                    else if (string.Equals(strOperator, Constants.ChangedOnYesterdayIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                    {
                        //From & To DateTime objects 
                        GetDateRangeDetails(DateRangeEnum.ChangedOnYesterday, out toDate, out fromdate);
                        //Creation of DateRange object
                        objExpressionNode = AndGroup.And(LeafNode.Leq(strFieldname, Constants.DateTimeStringDataType, toDate.ToString(Constants.CreateDateTimeFormat.Trim())), LeafNode.GtOrEq(strFieldname, Constants.DateTimeStringDataType, fromdate.ToString(Constants.CreateDateTimeFormat.Trim())));
                        // Changed-yesterday becomes a closed range: less-or-equal the end and
                        // greater-or-equal the start, both typed as date-time strings.
                        strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                    }
                    else if (string.Equals(strOperator, Constants.CurrentUserIndividualFilter, StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(strOperator, Constants.CurrentUserIndividualFilter, StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(strOperator, Constants.CurrentGroupsIndividualFilter, StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(strOperator, Constants.ProjectedFieldsIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Current user, group and projected-field filters cannot be expressed
                        // here. They only set blnIsCompleteFilter and leave strFilter unchanged.
                        blnIsCompleteFilter = true;
                    }
                    else
                    {
                        // Every other keyword is treated as a relative date range. A keyword
                        // GetRelativeDateFilter does not know gives null, ToFilterString then
                        // throws, and the catch clears strFilter and returns false.
                        objExpressionNode = GetRelativeDateFilter(strOperator, strFieldname);

                        strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                    }
                }
                else
                {
                    // An ordinary rule becomes a single leaf built from its operator, field, type
                    // and value.
                    objLeafNode = CreateExpressionNode4TaskList(strOperator, strFieldname, strDatatype, strValue);
                    strFilter = Constants.ParanthesisStart + objLeafNode.ToFilterString() + Constants.ParanthesisEnd;
                }
            }
            catch (Exception ex)
            {
                // strFilter is cleared on failure, so no partial filter from this rule is used.
                strFilter = string.Empty;
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_LIST_TEMPLATE_NAME, Settings.Default.EnableLogging, ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Method Parse the Where Clause for tasklist from a field and its value
        /// </summary>
        /// <param name="objField">Field</param>
        /// <param name="strFieldValue">Value of the field</param>
        /// <param name="objLeafNode">Object of leafnode</param>
        /// <param name="objExpressionNode">object of expressionnode class</param>
        /// <returns>bool</returns>
        private bool ParseWhereClauseforTask(SPField objField, string strFieldValue, ref LeafNode objLeafNode, ref ExpressionNode objExpressionNode)
        {
            try
            {
                // This overload builds an equality test on the field's internal name and type,
                // joined with AND, from a direct value instead of a parsed rule.
                string strFieldname = objField.InternalName;
                string strValue = strFieldValue;
                string strDatatype = objField.Type;
                string strCondition = OperatorConstants.And;
                string strOperator = OperatorConstants.Equal;
                // The same three-state chaining as the rule-based overload is used: extend the
                // expression, promote a leaf, or start a new leaf.
                if (objExpressionNode != null)
                {
                    objExpressionNode = CreateLeafNodeForLists(objExpressionNode, strCondition, strOperator, strFieldname, strDatatype, strValue);
                    strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                    if (string.IsNullOrEmpty(strCondition))
                    {
                        objExpressionNode = null;
                        objLeafNode = null;
                    }
                }
                else if (objExpressionNode == null && objLeafNode != null)
                {
                    // The previous leaf and this field's equality test are joined into the first
                    // expression.
                    objExpressionNode = CreateLeafNodeForLists(objLeafNode, strCondition, strOperator, strFieldname, strDatatype, strValue);
                    strFilter = Constants.ParanthesisStart + objExpressionNode.ToFilterString() + Constants.ParanthesisEnd;
                }
                else
                {
                    // With no prior node, the equality test becomes the starting leaf.
                    objLeafNode = CreateExpressionNode4TaskList(strOperator, strFieldname, strDatatype, strValue);
                    strFilter = Constants.ParanthesisStart + objLeafNode.ToFilterString() + Constants.ParanthesisEnd;
                }
            }
            catch (Exception ex)
            {
                // strFilter is cleared on failure, so a partial filter is not used.
                strFilter = string.Empty;
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_LIST_TEMPLATE_NAME, Settings.Default.EnableLogging, ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Method to create the date range filter for a relative date value
        /// </summary>
        /// <param name="strFilterValue">Relative date value</param>
        /// <param name="strFieldname">columnname</param>
        /// <returns>Date range filter</returns>
        private ExpressionNode GetRelativeDateFilter(string strFilterValue, string strFieldname)
        {
            // The method returns null when the keyword matches none of the six supported ranges,
            // or when building the range fails.
            ExpressionNode objDateFilter = null;
            string strDatatype = Constants.DateTimeStringDataType;
            try
            {
                DateTime toDate;
                DateTime fromdate;
                // Each supported keyword maps to a DateRangeEnum value. GetDateRangeDetails fills
                // the end and start dates, which become an AND of less-or-equal on the end and
                // greater-or-equal on the start.
                if (string.Equals(strFilterValue, Constants.WithinThisWeekIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRangeDetails(DateRangeEnum.WithinThisWeek, out toDate, out fromdate);
                    objDateFilter = AndGroup.And(LeafNode.Leq(strFieldname, strDatatype, toDate.ToString(Constants.CreateDateTimeFormat)), LeafNode.Geq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat)));
                }
                else if (string.Equals(strFilterValue, Constants.WithinThisMonthIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRangeDetails(DateRangeEnum.WithinThisMonth, out toDate, out fromdate);
                    objDateFilter = AndGroup.And(LeafNode.Leq(strFieldname, strDatatype, toDate.ToString(Constants.CreateDateTimeFormat)), LeafNode.Geq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat)));
                }
                else if (string.Equals(strFilterValue, Constants.WithinLastWeekIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRangeDetails(DateRangeEnum.WithinLastWeek, out toDate, out fromdate);
                    objDateFilter = AndGroup.And(LeafNode.Leq(strFieldname, strDatatype, toDate.ToString(Constants.CreateDateTimeFormat)), LeafNode.Geq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat)));
                }
                else if (string.Equals(strFilterValue, Constants.WithinLastMonthIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRangeDetails(DateRangeEnum.WithinLastMonth, out toDate, out fromdate);
                    objDateFilter = AndGroup.And(LeafNode.Leq(strFieldname, strDatatype, toDate.ToString(Constants.CreateDateTimeFormat)), LeafNode.Geq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat)));
                }
                else if (string.Equals(strFilterValue, Constants.LastOneWeekIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRangeDetails(DateRangeEnum.LastOneWeek, out toDate, out fromdate);
                    objDateFilter = AndGroup.And(LeafNode.Leq(strFieldname, strDatatype, toDate.ToString(Constants.CreateDateTimeFormat)), LeafNode.Geq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat)));
                }
                else if (string.Equals(strFilterValue, Constants.LastTwoWeekIndividualFilter, StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRangeDetails(DateRangeEnum.LastTwoWeek, out toDate, out fromdate);
                    objDateFilter = AndGroup.And(LeafNode.Leq(strFieldname, strDatatype, toDate.ToString(Constants.CreateDateTimeFormat)), LeafNode.Geq(strFieldname, strDatatype, fromdate.ToString(Constants.CreateDateTimeFormat)));
                }
            }
            catch (Exception ex)
            {
                // The failing keyword is logged together with the message. The caller then
                // receives null.
                LogWriter.GetInstance().WriteToLog(AppResources.EXPORT_LIST_TEMPLATE_NAME, Settings.Default.EnableLogging, new object[] { strFilterValue, ex.Message });
            }
            return objDateFilter;
        }
        #endregion "Task List migration"
        #endregion CustomMethods
    }
}
