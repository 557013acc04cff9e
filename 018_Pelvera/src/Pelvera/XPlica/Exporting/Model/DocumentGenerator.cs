namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// Identifies how a check-in comment data should be migrated.
    /// </summary>
    public enum CheckInCommentOptions
    {
        /// <summary>
        /// The check-in comment is left empty.
        /// </summary>
        DoNotMigrate,
        FromExternalReferenceFile,
        FromSource,
        Specified,
        CheckInCommentsForNewVersions,
        // The names that 039's check-in options page (App/Export/Ui) uses: the default (empty) comment, the lookup
        // file's column, the comment with macros, and the specified (empty) comment.
        UseDefaultComments = DoNotMigrate,
        UseLookupColumn = FromExternalReferenceFile,
        UseMacros = Specified,
        UseSpecifiedComment = CheckInCommentsForNewVersions
    }

    /// <summary>
    /// Identifies how a content approval status should be migrated
    /// </summary>
    public enum ContentApprovalStatusOptions
    {
        Approved,
        Denied,
        Pending,
        Draft,
        Scheduled,
        None,
        /// <summary>
        /// Unlike the fixed statuses above, this and the next member take the status per document
        /// from a source.
        /// </summary>
        MetadataFileColumn,
        SharePointColumn,
        // The names that 039's content approval page (App/Export/Ui) uses: the status left as it is, taken from a
        // metadata file column, and a value of its own for the status reset.
        NoChange = None,
        UseColumn = MetadataFileColumn,
        Reset = 8
    }

    /// <summary>
    /// Identifies how a content type needs to be migrated.
    /// </summary>
    public enum ContentTypeOptions
    {
        /// <summary>
        /// Interprets that the content type must be used from the target SharePoint server (default site collection).
        /// </summary>
        UseDefault,
        /// <summary>
        /// Interprets that the content type must be used by the option specified by user.
        /// </summary>
        Specified,
        /// <summary>
        /// Interprets that the content type must be used by the value available is the source server.
        /// </summary>
        FromSharePoint,
        /// <summary>
        /// Interprets that the content type value will be available as value in the meta data file. 
        /// </summary>
        FromMetadata,
        // The names that 039's content type page uses; it reads them as its combo box index + 1, so
        // they stand at these values (ClearContent, the second choice, at FromSharePoint's place).
        NoChange = UseDefault,
        AssignContent = Specified,
        ClearContent = FromSharePoint,
        AssignMetadata = FromMetadata,
        // The names that 039's content type page (App/Export/Ui) uses, read the same way (its combo box index + 1).
        CreateDefaultContentType = UseDefault,
        CreateContentType = Specified,
        UseExistingContentType = FromSharePoint,
        CompareWithMetadataFile = FromMetadata
    };

    /// <summary>
    /// Chooses where the system date is taken from when a document is written to the target; None
    /// leaves the date the server assigns.
    /// </summary>
    public enum SystemDateUpdateOptions
    {
        None,
        SharePointColumn,
        MetadataFileColumn,
        // The names that 039's system dates page uses.
        NotAssigned = None,
        AssignFromSource = SharePointColumn,
        AssignFromMetadataFile = MetadataFileColumn,
        // The names that 039's date options page (App/Export/Ui) uses: the crawled (source) date, a metadata file column.
        FromCrawling = SharePointColumn,
        Manual = MetadataFileColumn
    }

    /// <summary>
    /// Chooses which user is recorded as the system user; only Specific takes a value given by the
    /// user.
    /// </summary>
    public enum SystemUserUpdateOptions
    {
        None,
        Specific,
        MetadataFileColumn,
        SharePointColumn,
        // The names that 039's system users page (App/Export/Ui) uses for its codes 3 and 2.
        NullValue = SharePointColumn,
        Person = MetadataFileColumn
    }
}
