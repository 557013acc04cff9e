// Members the main version's TaskRunnerCore partials read and no file of the first commit holds (missing from the first
// commit): SPServerVersion with SPVersion.GetServerVersion() (.ImportFile compares the destination server with SharePoint 2010
// and 2013 before it updates system metadata); the runner's ActionResult property, which WebDetailsCache sets (.ExportControllers's
// result constants are TaskRunnerCore.ActionResults, Names.cs); GetApprovalText (.ImportFolderItem, .UpdateItems: the inverse of .ContentTypeAndApproval's
// SetContentApprovalStatus); the main version's CanAllowToImport (.ImportFile, .ImportFolderItem, .ListViews, .UpdateItems; the non-partial copy
// Pelvera.XPlica.Exporting.ProcessManagement.TaskRunnerCore.cs holds another version's); GetMetadataRowForFile (.CreateSiteAndFolders,
// .UpdateItems: the file form of .ImportFolderItem's GetMetadataRowForFolder); BeginDocumentVersioning (.ImportFile, .ImportFolderItem: the check-out that
// EndDocumentVersioning's check-in closes); the author field's internal name .ExportProcess writes back (ItemField);
// and the placeholders, holding their own names (BUILD.md: hidden strings), for the workflow definition scopes .WorkflowDefinitions2013 sets
// (WorkflowRestrictScopes, beside WorkflowRestrictTypes in TaskRunnerCore.Steps.cs) and .UserColumnRules's reference-column suffix
// (StringExtension).
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>A SharePoint server's release, numbered as 032's SPVersionFamily (so later releases and Online compare above
    /// SPServer2013).</summary>
    public enum SPServerVersion
    {
        SPServer2007 = SPVersionFamily.SharePoint2007,
        SPServer2010 = SPVersionFamily.SharePoint2010,
        SPServer2013 = SPVersionFamily.SharePoint2013
    }

    internal static class SPServerVersionMembers
    {
        /// <summary>The server release of a site's version (its family).</summary>
        public static SPServerVersion GetServerVersion(this SPVersion version) => (SPServerVersion)(int)version.Family;
    }

    /// <summary>The suffix .UserColumnRules gives a reference column's display name in a migration rule row.</summary>
    internal static partial class StringExtension
    {
        public const string REFERENCE_IDENTIFIER = nameof(REFERENCE_IDENTIFIER);
    }

    public partial class TaskRunnerCore
    {
        /// <summary>The result of the current action (below 0 an error), as WebDetailsCache sets it before TrackImportProcess.</summary>
        internal int ActionResult
        {
            get { return _actionResult; }
            set { _actionResult = value; }
        }

        /// <summary>
        /// The text of a content approval status that replaces the status smart tag of the approval comment (.ImportFolderItem, .UpdateItems): the
        /// name the list's status table gives it (SPList.History(): name to DMSApprovalStatus, as SetContentApprovalStatus
        /// reads it), else the status's own name.
        /// </summary>
        private string GetApprovalText(XPlicaListManagement12.SPContentApprovalStatusType status, Dictionary<string, int> statusTable)
        {
            if (statusTable != null)
            {
                foreach (KeyValuePair<string, int> entry in statusTable)
                {
                    if (ApprovalStatusOf((DMSApprovalStatus)entry.Value) == status)
                    {
                        return entry.Key;
                    }
                }
            }
            return status.ToString();
        }

        private static XPlicaListManagement12.SPContentApprovalStatusType? ApprovalStatusOf(DMSApprovalStatus status)
        {
            switch (status)
            {
                case DMSApprovalStatus.ApprovalStatusApproved: return XPlicaListManagement12.SPContentApprovalStatusType.Approved;
                case DMSApprovalStatus.ApprovalStatusRejected: return XPlicaListManagement12.SPContentApprovalStatusType.Denied;
                case DMSApprovalStatus.ApprovalStatusPending: return XPlicaListManagement12.SPContentApprovalStatusType.Pending;
                case DMSApprovalStatus.ApprovalStatusDraft: return XPlicaListManagement12.SPContentApprovalStatusType.Draft;
                case DMSApprovalStatus.ApprovalStatusScheduled: return XPlicaListManagement12.SPContentApprovalStatusType.Scheduled;
                default: return null;
            }
        }

#if MAIN_TASKRUNNERCORE
        /// <summary>
        /// True when the current item must not be imported (.ImportFile, .ImportFolderItem, .ListViews, .UpdateItems then mark it cancelled with -10): its metadata
        /// could not be taken over (extraction, author/editor, dates or content type failed) and the task does not continue
        /// with metadata warnings. A system-user or mandatory-field error is reported apart (.ListViews).
        /// </summary>
        private bool CanAllowToImport
        {
            get
            {
                bool hasWarnings = _isMetadataError || _isCreatedByError || _isModifiedByError || _isCreatedDateError
                    || _isModifiedDateError || _isContentTypeError;
                return _taskSettings.Metadata.DoesContinueWithWarnings == false && hasWarnings;
            }
        }

        /// <summary>
        /// Begins a new version of an existing destination file before its content is written (.ImportFile, .ImportFolderItem): checks it out, so
        /// that EndDocumentVersioning's check-in (.ImportFolderItem) ends the version. A failed check-out leaves its text in
        /// _actionRemarks (CheckOut, .FolderImport); exceptions are logged and return false.
        /// </summary>
        private bool BeginDocumentVersioning(SPFile file)
        {
            bool functionReturnValue = false;
            try
            {
                functionReturnValue = CheckOut(file);
            }
            catch (Exception exc)
            {
                functionReturnValue = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_INITIALIZE_ASYNC_IMPORT, nameof(BeginDocumentVersioning), exc.Message);
            }
            return functionReturnValue;
        }

        /// <summary>
        /// The metadata lookup rows of a file (.CreateSiteAndFolders, .UpdateItems), as GetMetadataRowForFolder (.ImportFolderItem) finds a folder's: with a batch file
        /// as the lookup its first row always applies, else the rows whose file path is the file's. Null when there is no
        /// table or on error.
        /// </summary>
        private DataRow[] GetMetadataRowForFile(string absoluteSourceFilePath)
        {
            DataRow[] rows = null;
            try
            {
                if (_metadataTable != null)
                {
                    if (_taskSettings.IsBatchFileUsedAsLookupFile == true)
                    {
                        rows = new DataRow[] { _metadataTable.Rows[0] };
                    }
                    else
                    {
                        rows = _metadataTable.Select(string.Format("mlc.FilePath = {0}", StringFormat.Quotes(absoluteSourceFilePath)));
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_ERROR, Resources.ARS_EXECUTE_JOB, new object[] { exc.Message, absoluteSourceFilePath });
            }
            return rows;
        }
#endif

        /// <summary>The internal names of the item fields .ExportProcess writes back on an item (MapItemField): its author.</summary>
        internal static class ItemField
        {
            public const string CreatedBy = "Author";
        }

        /// <summary>The scopes .WorkflowDefinitions2013 restricts a 2013 workflow definition to (its RestrictToScope property).</summary>
        internal static class WorkflowRestrictScopes
        {
            public static string SharedScope()
            {
                return nameof(SharedScope);
            }

            public static string ListScope()
            {
                return nameof(ListScope);
            }
        }
    }
}
