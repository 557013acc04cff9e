/*
 * Sets up a list-management object that updates list items and documents. The constructor gives
 * every per-item field a starting value, then runs permission-summary and mid-layer setup.
 * resetItemInfo clears the processed count and refreshes the mid layer, controls and progress
 * before a run. getFileInfoFromIndexTable loads mapping and metadata-lookup information, settles
 * the item total in status and seeds the progress values. The paired Date/Text DateTime fields and
 * the UpdateNone user strings set here act as sentinels that the metadata builders in this class
 * test when choosing what to send.
 */
#region using statements

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Net;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Controls;
using File = System.IO.File;
using ListItemCollection = Microsoft.SharePoint.Client.ListItemCollection;
using SPFieldLookupValue = Microsoft.SharePoint.Client.FieldLookupValue;

#endregion

namespace Pelvera.DocKIT.AllList.Updating.DocKITListManagement12
{
    public partial class DocKITListManagement12 : DocKITListManagementBase, IDocKITListManagement
    {       
        #region Constructors

        /// <summary>
        /// Hands the site URL, user name and credentials to the base, then sets every field
        /// declared below before any setup work runs.
        /// </summary>
        public DocKITListManagement12(string spSiteURL, string userName, ICredentials credentials)
            : base(spSiteURL, userName, credentials)
        {
            usingErrorLogHandler = true;
            processingLookupItemFieldName = string.Empty;
            filePath = string.Empty;
            usingStatusLogHandler = true;
            fileCreatedDate = DateTime.Now;
            // Each ...Text DateTime starts at DateTime.MinValue, which the metadata builders read
            // as no imported value. For example, with fileCreatedText still at MinValue, the
            // created date goes out as fileCreatedDate (now) with Local kind. Any other value goes
            // out as the Text value with Utc kind.
            fileCreatedText = DateTime.MinValue;
            fileModifiedDate = DateTime.Now;
            fileModifiedText = DateTime.MinValue;
            orgFolderCreatedDate = DateTime.Now;
            folderCreatedText = DateTime.MinValue;
            orgFolderModifiedDate = DateTime.Now;
            folderModifiedText = DateTime.MinValue;
            contentApprovalLatestUpdate = DateTime.Now;
            contentApprovalFormattedText = DateTime.MinValue;
            multiLineColumn = string.Empty;
            filename = string.Empty;
            approvalStatus = string.Empty;
            createdDate = string.Empty;
            createdBy = string.Empty;
            // UpdateNone is the "no user to import" sentinel. The file metadata builders add a
            // user update only when userCreated or userModified differs from it, so these defaults
            // alone send no user change.
            userCreated = LocalizedStrings.UpdateNone;
            userModified = LocalizedStrings.UpdateNone;
            hashAlgorithm = string.Empty;
            sharedLinkMode = string.Empty;
            sharedLinkDuration = string.Empty;
            columnValueDelimiter = string.Empty;
            folderNamehashString = string.Empty;
            columnValue = string.Empty;
            itemTitle = string.Empty;
            itemName = string.Empty;
            itemUrl = string.Empty;
            itemContentType = string.Empty;
            itemCheckInComment = string.Empty;
            itemVersion = string.Empty;
            itemPath = string.Empty;
            // Folder counterparts of the user sentinels. The folder builders compare these, not
            // userCreated and userModified, with UpdateNone.
            folderUserCreated = LocalizedStrings.UpdateNone;
            folderUserModified = LocalizedStrings.UpdateNone;
            folderUrl = string.Empty;
            folderContentType = string.Empty;
            folderDescription = string.Empty;
            folderPath = string.Empty;
            targetFolderPath = "";
            targetFileName = "";
            // Starting approval status. GetApprovalStatus resets it for each item, and every file
            // and folder metadata builder copies it into its request.
            spFileApprovalStatusType = SPContentApprovalStatusType.Pending;
            approvalComments = "";
            contentApprovalText = "";
            lookupFileName = string.Empty;
            
            // Empty tables created up front so later code has objects to fill;
            // initializeStatusTable is called on them during getFileInfoFromIndexTable.
            statusTable = new DataTable();
            excelSchemaTable = new DataTable();
            schemaTable = new DataTable();

            lookupSheetName = string.Empty;
            lookupKeyColumn = string.Empty;
            lookupValueColumn = string.Empty;

            outFileType = "";
            outXsltFile = "";
            originalFileType = "";
            outFileName = "";
            outFileNameWithoutProperties = "";
            outFileHTML = "";
            outFileTitle = "";
            outFileState = "";
            outFileAutoText = "";
            outFileNoaccessHTML = "";
            folderName = "";
            folderTitle = "";
            folderState = "";
            private_fileGenerateOption = ItemActionOptions.UpdateOrCreate;
            private_overWriteDocuments = true;
            lookupItemIndex = string.Empty;
            lookupItemDelimiter = string.Empty;
            lookupColumnName = string.Empty;
            lookupColumnValue = string.Empty;
            lookupItems = new List<LookupItem>();
            listManagementStatus = new ListManagementStatus();
            currentItemUrl = string.Empty;
            currentItemName = string.Empty;
            batchFileName = "";
            batchFilePath = "";
            isFirstBatch = true;

            // These two calls come after the whole field block, so they see every default above
            // rather than unset fields.
            computePermissionSummaryInfo();
            initializeObjectMidLayer();
        }
        #endregion

        #region DocKITAListManagement Base functions

        /// <summary>
        /// Empty override: this class sets no authentication defaults of its own.
        /// </summary>
        internal override void setDefaultValuesForAuth()
        {

        }

        /// <summary>
        /// Zeroes processedItemCount before resetting the mid layer, so the control and progress
        /// refreshes that follow start from a zero count. It returns true in every case.
        /// </summary>
        internal override bool resetItemInfo()
        {
            processedItemCount = 0;
            resetObjectMidLayer();
            updateControlElementsObjectLayer();
            updateProgressObjectLayer();
            return true;
        }

        /// <summary>
        /// Prepares a run. It reads mapping and lookup information, fixes the item total in status,
        /// builds the status table and resets progress. It returns true unless the total-row count
        /// reports an error, in which case it throws.
        /// </summary>
        internal override bool getFileInfoFromIndexTable()
        {
            // Only template-based mapping reads stored mapping settings. If that read returns
            // null, maxNumberOfMapping keeps whatever value it already had.
            if (MappingSettings.Lookup.MappingOption == Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseTemplate)
            {
                indexItemMappingDt = Pelvera.DocKIT.Controls.MappingSettings.readMappingSettings(MappingSettings.Lookup.TemplateName);

                if (indexItemMappingDt != null)
                {
                    maxNumberOfMapping = indexItemMappingDt.GetItemsMappingCount();
                }
            }

            // A non-empty metadata file clears outXsltFile and reads item information from either
            // the batch file or the metadata file. The batch-file reader also writes status
            // through its out parameter.
            if (MappingSettings.Lookup.MetadataFile != "")
            {
                outXsltFile = "";

                if (MappingSettings.IsBatchFileUsedAsLookupFile)
                    getMetaFileInformationFromBatchFile(out status);
                else
                    getMetaFileInformation();
            }
            else
            {
                // With no metadata file, both output descriptors are marked NotAvailable and
                // folder lookup information is read instead.
                outXsltFile = LocalizedStrings.NotAvailable;
                outFileType = LocalizedStrings.NotAvailable;
                getMetadataFolderLookupInformation();
            }

            // For delete and add-document-from-list-item runs, the item total is recounted into
            // status. A result of -1 with a non-empty summary aborts with the summary as the
            // exception message. A result of -1 with an empty summary continues.
            if ((generateActionType == LocalizedStrings.Delete) || (generateActionType == LocalizedStrings.AddDocumentFromListItem))
            {
                string summary = string.Empty;
                status = MappingSettings.UpdateItems.GetTotalRowCount(out summary);
                if ((status == -1) && (string.IsNullOrEmpty(summary) == false))
                {
                    throw new Exception(summary);
                }
            }
            updateControlElementsObjectLayer();
            updateProgressObjectLayer();
            initializeStatusTable();
            // statusValue starts at -1 and the bar at 1 with 0 displayed. progressbarPercentage is
            // one item's share of the total: a status of 200 gives 1/200*100 = 0.5 percent per
            // item.
            statusValue = -1;
            progressbarPercentage = 1d / status * 100d;
            percentageProgressBarValue = 1;
            percentageDisplayProgressBarValue = 0;
            return true;
        }
        #endregion

        #region Private fields

        private bool usingErrorLogHandler;
        private string processingLookupItemFieldName;
        private string filePath;
        private bool usingStatusLogHandler;
        private DateTime fileCreatedDate;
        private DateTime fileCreatedText;
        private DateTime fileModifiedDate;
        private DateTime fileModifiedText;
        private DateTime orgFolderCreatedDate;
        private DateTime folderCreatedText;
        private DateTime orgFolderModifiedDate;
        private DateTime folderModifiedText;
        DateTime contentApprovalLatestUpdate;
        private DateTime contentApprovalFormattedText;
        private string approvalComments;
        private string userCreated;
        private string userModified;
        private string multiLineColumn;
        private string filename;
        private string approvalStatus;
        private string createdDate;
        private string createdBy;
        private DataTable statusTable;
        private DataTable excelSchemaTable;
        private DataTable schemaTable;

        private string hashAlgorithm;
        private string sharedLinkMode;
        private string sharedLinkDuration;
        private string fileFormatType;
        private string folderNamehashString;
        private string columnValueDelimiter;
        private string columnValue;

        private string itemTitle;
        private string itemName;
        private string itemUrl;
        private string itemContentType;
        private string itemCheckInComment;
        private string itemVersion;
        private string itemPath;
        private string folderUserCreated;
        private string folderUserModified;
        private string folderUrl;
        private string folderContentType;
        private string folderDescription;
        private string folderPath;
        private string targetFolderPath;
        private string targetFileName;
        private SPContentApprovalStatusType spFileApprovalStatusType;
        private string contentApprovalText;
        private string lookupFileName;
        private string lookupSheetName;
        private string lookupKeyColumn;
        private string lookupValueColumn;

        private string outXsltFile;
        private string outFileType;
        private string originalFileType;
        private string outFileName;
        private string outFileNameWithoutProperties;
        private string outFileHTML;
        private string outFileTitle;
        private string outFileState;
        private string outFileAutoText;
        private string outFileNoaccessHTML;
        private string folderName;
        private string folderTitle;
        private string folderState;
        private ItemActionOptions private_fileGenerateOption;
        private bool private_overWriteDocuments;

        private string lookupItemIndex;
        private string lookupItemDelimiter;
        private string lookupColumnName;
        private string lookupColumnValue;
        private List<LookupItem> lookupItems;
        private ListManagementStatus listManagementStatus;
        private string currentItemUrl;
        private string currentItemName;
        private string batchFileName;
        private string batchFilePath;
        private bool isFirstBatch;

        /// <summary>
        /// Starts null. The metadata builders check it for null and IsSP2010Plus before sending any
        /// request, and otherwise take their non-request path.
        /// </summary>
        SPClient_13 sharePoint_13 = null;
        #endregion
    }
}
