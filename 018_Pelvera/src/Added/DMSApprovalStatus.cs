// The approval states a source's status table maps its status texts to (TaskRunnerCore.ContentTypeAndApproval's SetContentApprovalStatus
// turns each into the destination's SPContentApprovalStatusType). Missing from the first commit; the values are
// SharePoint's moderation status numbers, in the order of SPContentApprovalStatusType's states.
namespace Pelvera.DMS
{
    internal enum DMSApprovalStatus
    {
        ApprovalStatusApproved = 0,
        ApprovalStatusRejected = 1,
        ApprovalStatusPending = 2,
        ApprovalStatusDraft = 3,
        ApprovalStatusScheduled = 4
    }
}
