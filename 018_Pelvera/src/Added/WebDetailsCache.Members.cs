// What WebDetailsCache (ProcessManagement/WebDetailsCache.cs, the site-column cache the runner builds per web pair,
// TaskRunnerCore.PrepareExport, and resets after an import, .ProcessList) uses beside its fields (WebDetailsCache.Fields.cs), missing from the
// first commit: the access level of a web it tests, the codes it records an action result with, its texts
// (the table LanguageFile, placeholders holding their own name as in Constants.cs), the routing settings it sets on the
// field creator under the names of its own version, and the server-service call it creates site columns with.
// WebDetailsCache.cs was written over another version's web model (WebPermissions.*); it is joined onto 032's classes:
// WebDetails = SPWeb, Field = SPField, RoleDefinition = SPRoleDefinition, WebGroups.WebGroup = SPGroup, Users.User =
// SharePointUser, FieldCreation = SPFieldCreator, TermSetDetails = TaxonomyDetails, ColumnDetails and
// ExternalContentTypeDetails = 032's ColumnDetails and ExternalDetails.
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// How far the runner can reach a web (WebDetailsCache compares the two webs' levels): read only (Export), written
    /// through the server's web services (Import), or also through the client object model (above Import), which reads
    /// the term sets and creates columns on the client side.
    /// </summary>
    internal enum WebType
    {
        None,
        Export,
        Import,
        ClientObjectModel
    }

    /// <summary>The result WebDetailsCache records a site column's creation with (as the runner's action results).</summary>
    internal enum LogStatus
    {
        Failed = -1,
        Successful = 1
    }

    internal static class LanguageFile
    {
        // Field types and names the cache compares columns with (also in switch cases).
        public const string BusinessData = nameof(BusinessData);
        public const string ExternalDataColumn = nameof(ExternalDataColumn);
        public const string FIELD_HIDDEN_NOTES_TYPE = nameof(FIELD_HIDDEN_NOTES_TYPE);
        public const string LookupColumn = nameof(LookupColumn);
        public const string LookupMulticolumn = nameof(LookupMulticolumn);
        public const string MMDColumn = nameof(MMDColumn);
        public const string MMDMultiColumn = nameof(MMDMultiColumn);
        public const string Taxonomy_DisplayValue = nameof(Taxonomy_DisplayValue);
        public const string Taxonomy_Keyword = nameof(Taxonomy_Keyword);
        public const string WEBLIST_DELETE_VALUE = nameof(WEBLIST_DELETE_VALUE);

        // Stages, statuses and log texts.
        public const string ColumnCreation_ExceptionLog = nameof(ColumnCreation_ExceptionLog);
        public const string Exception_FindColumnRouting = nameof(Exception_FindColumnRouting);
        public const string Exception_ResetCache = nameof(Exception_ResetCache);
        public const string FailedStatus = nameof(FailedStatus);
        public const string FailedStatusCreationError = nameof(FailedStatusCreationError);
        public const string FileRemarkSettingCreationMeta = nameof(FileRemarkSettingCreationMeta);
        public const string FileRemarkSettingCreationMetaDetails = nameof(FileRemarkSettingCreationMetaDetails);
        public const string ImportIssueFileNameTag = nameof(ImportIssueFileNameTag);
        public const string ImportIssueSeperatorTag = nameof(ImportIssueSeperatorTag);
        public const string Stage_CreatingSiteColumn = nameof(Stage_CreatingSiteColumn);
        public const string Stage_CrossCheckSiteColumns = nameof(Stage_CrossCheckSiteColumns);
        public const string Stage_CrossCheckingColumns = nameof(Stage_CrossCheckingColumns);
        public const string Stage_PrepareTaxonomyHiddenNoteFields = nameof(Stage_PrepareTaxonomyHiddenNoteFields);
        public const string SucceededStatus = nameof(SucceededStatus);
        public const string UrlMatchingLogSeperator = nameof(UrlMatchingLogSeperator);
        public const string XML_Error = nameof(XML_Error);
    }

    /// <summary>
    /// The routing settings WebDetailsCache sets on the field creator (032's SPFieldCreator) under its own version's names:
    /// a source column routed to an existing destination column is mapped, not created.
    /// </summary>
    internal static class SPFieldCreatorRouting
    {
        extension(SPFieldCreator creator)
        {
            public bool RouteExistingMetadataField
            {
                get => creator.IsMappingAvailable;
                set => creator.IsMappingAvailable = value;
            }

            /// <summary>The destination column a lookup shows, or the business data column, the source is routed to.</summary>
            public string TargetFieldName
            {
                get => creator.TargetShowField;
                set => creator.TargetShowField = value;
            }

            public string TargetList
            {
                get => creator.TargetLookupList;
                set => creator.TargetLookupList = value;
            }

            public string TargetTaxonomyGroup
            {
                get => creator.TargetTaxGroup;
                set => creator.TargetTaxGroup = value;
            }

            public string TargetTaxonomystore
            {
                get => creator.TargetTermStore;
                set => creator.TargetTermStore = value;
            }

            public string TargetTaxonomyTermset
            {
                get => creator.TargetTermset;
                set => creator.TargetTermset = value;
            }

            public string ExternalContentType
            {
                get => creator.TargetExternalContentType;
                set => creator.TargetExternalContentType = value;
            }
        }
    }
}
