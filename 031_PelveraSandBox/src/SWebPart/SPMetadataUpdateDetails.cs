/*
 * Declares two enums and a class made only of public fields, so it carries values but enforces no
 * rules among them.
 */
using System;
using Microsoft.SharePoint;

namespace Pelvera.SandBox.SWebPart
{
    /// <summary>
    /// Members are numbered from zero, so Approved is 0 and is the default ApprovalStatusType.
    /// </summary>
    public enum SPContentApprovalStatusType
    {
       Approved,
       Denied,
       Pending,
       Draft,
       Scheduled
    }
    /// <summary>
    /// Utc is 0, so each Kind field defaults to Utc until set.
    /// </summary>
    public enum SPSystemDateTimeKind
    {
        /// <summary>Represents Coordianted Universal Time (UTC).</summary>
        Utc,
        /// <summary>Represents the current computer's local timezone.</summary>
        local
    }

    public class SPMetadataUpdateDetails
    {
        /// <summary>
        /// All flags start false, and nothing stops doesUpdateNone being true alongside the others.
        /// </summary>
        public bool doesUpdateNone;
        public bool doesUpdateCreated;
        public bool doesUpdateModified;
        public bool doesUpdateDiscussion;
        public bool doesUpdateAuthor;
        public bool doesUpdateEditor;
        public bool doesUpdateStatus;

        public SPContentApprovalStatusType ApprovalStatusType;
        public SPSystemDateTimeKind CreatedKind;
        public SPSystemDateTimeKind ModifiedKind;
        public SPSystemDateTimeKind DiscussionLastUpdatedKind;

        /// <summary>
        /// Unset dates default to DateTime.MinValue.
        /// </summary>
        public System.DateTime Created;
        public System.DateTime Modified;
        public System.DateTime DiscussionLastUpdated;
        public string CreatedBy;
        public string ModifiedBy;

        public string Comment;
        public bool IsFolder;
        public bool IsPublishNeeded;
        public bool SuppressVersion;
        public bool AllowUnsafeUpdates;
    }
}
