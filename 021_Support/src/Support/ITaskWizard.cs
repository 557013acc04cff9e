/*
 * Declares the wizard contract that shows a dialog and reports its DialogResult, a cancellation
 * handler, and two shared enums: the kinds of action and the outcomes a task run can return.
 */
using System.Windows.Forms;

namespace Support
{
    public interface ITaskWizard
    {
        string TaskName { get; set; }

        string ApplicationPath { get; set; }

        string TaskType { get; set; }

        string SubTaskType { get; set; }

        bool IsNewTask { get; set; }

        DialogResult ShowWizard();
    }

    public delegate void WizardStateHandler(object sender, WizardCancelledEventArgs e);
}

namespace Pelvera.DocKIT.AllList
{
    /// <summary>
    /// Members take implicit values from zero in declaration order. Inserting or reordering one
    /// changes the number of every later member, and of any value already stored as a number.
    /// </summary>
    public enum BaseActionType
    {
        QuickUpdateAction,
        QuickDeleteAction,
        ImportAction,
        DeleteAction,
        MixedAction,
        Add,
        Attachment,
        AttachmentAndStandardAction,
        Both,
        CheckIn,
        CheckinAction,
        CheckoutAction,
        Combined,
        Continue,
        Copy,
        CopyAndMoveFolderFilesToDocLibrary,
        CopyAndMoveFolderWfMergeDocsInSingleDoc,
        CopyAndUpdateFolderFilesToDocLibrary,
        CopyDataBuIlder,
        CreateItem,
        CreateNewItem,
        CreateSPQuery,
        CreateandDeleteItem,
        Delete,
        DeleteFiles,
        DeleteItem,
        DeleteItemOnly,
        DeleteItems,
        Document,
        Export,
        FolderCreatorBuilder,
        GetUpdateListItem,
        Import,
        ItemActions,
        JUSTCOPY,
        JUSTDELETE,
        Log,
        ManageItems,
        Metadata,
        Mixed,
        MixedActions,
        Modify,
        Move,
        NoActions,
        OnlyUpdate,
        Reusable,
        Rollback,
        SERVERSIDEMERGE,
        StandardActionOnly,
        StandardActions,
        StopGetUpdateListItem,
        StopUpdateSPQuery,
        SyncExport,
        SyncImport,
        Synchronize,
        SynchronizeFolderFilesToDocLibrary,
        Update,
        UpdateAction,
        UpdateAndDelete,
        UpdateExistingItem,
        UpdateFiles,
        UpdateItem,
        UpdateItems,
        UpdateSPQuery,
        Upload,
        UpsertList
    }

    /// <summary>
    /// Many names alias the first six values, so Success, RunCompleted and Completed compare equal.
    /// A switch may use only one name per value, and ToString on an aliased value can return any
    /// name that shares it.
    /// </summary>
    public enum RunTaskResult
    {
        /// <summary>
        /// Completed is 0, so a default RunTaskResult reads as Completed.
        /// </summary>
        Completed,
        Incomplete,
        ByEvalLimit,
        ByCancellation,
        Error,
        CouldntContinue,
        Successful = Completed,
        Success = Completed,
        InCompleteByCancellation = ByCancellation,
        UserCancelled = ByCancellation,
        IncompleteByLimit = ByEvalLimit,
        EvalLimitReached = ByEvalLimit,
        // As the list updater engine names them (023 TaskRunnerCore.RunTask RunTask).
        RunCompleted = Completed,
        IncompleteByEvalLimit = ByEvalLimit,
        IncompleteByCancellation = ByCancellation
    }
}
